' Reads and writes employee records, restaurant table sections and table layout rows through a
' provider-neutral ADO.NET factory. Each method creates its own connection from DBfactory with
' empConString or rstConString, adds "?" parameters through cmdParameterAdd in placeholder order,
' opens the connection, passes the command to qualifyParameterDBCommand, and then reads rows into
' userInfo, tableSection or table objects or counts affected rows. No method throws to its caller:
' errors go to displayError, and the caller gets an empty list, a default object or False instead.
' The Finally blocks close the connection when it was closed on entry, which is the case for each
' freshly created connection here.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports POSLink2
Imports System.Data.Common

Partial Public Class dbService


    ''' <summary>
    ''' Returns every employeeInfo row, optionally narrowed by a raw SQL condition and a store ID.
    ''' initClause is inserted verbatim after "where", so it must be a complete SQL condition; only
    ''' initStoreID goes through a parameter. On any failure, including a failed conversion of a
    ''' single column, the whole list is thrown away and an empty list is returned.
    ''' </summary>
    Public Function getAllUserInfo(Optional initClause As String = "", Optional initStoreID As String = "") As List(Of userInfo)
        Dim mTempItem As New userInfo
        Dim sqlStr As New Text.StringBuilder

        Dim mList As New List(Of userInfo)
        Dim sqlConnection As Common.DbConnection
        Dim sqlCommand As Common.DbCommand

        Dim sqlReader As Common.DbDataReader

        sqlConnection = DBfactory.CreateConnection
        sqlConnection.ConnectionString = empConString

        sqlCommand = sqlConnection.CreateCommand
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConnection

        sqlStr.Append("SELECT * FROM [employeePos].[dbo].[employeeInfo]")

        ' The condition text itself is not parameterized; any quotes or values inside initClause
        ' must already be valid SQL.
        If initClause <> "" Then
            sqlStr.Append(" where " + initClause)
        End If

        If initStoreID <> "" Then
            ' The lowercase "where" can only come from the branch above, so this test amounts to
            ' "initClause was given". For example, initClause "jobTitle = 'cook'" with store "5"
            ' produces "... where jobTitle = 'cook' and storeID = ? ", while store "5" alone
            ' produces "... where storeID = ? ".
            If sqlStr.ToString.Contains("where") = True Then
                sqlStr.Append(" and storeID = ? ")
                ' The two branches use different parameter names, but each adds exactly one
                ' parameter for the single "?" appended beside it.
                Call cmdParameterAdd("@storeID", DbType.String, initStoreID, sqlCommand)
            Else
                sqlStr.Append(" where storeID = ? ")
                Call cmdParameterAdd("@storeID1", DbType.String, initStoreID, sqlCommand)
            End If
        End If
        sqlCommand.CommandText = sqlStr.ToString

        ' The state is captured before opening so that Finally closes only a connection this
        ' method opened. That state is always Closed for the new connection created above.
        Dim sqlConState As ConnectionState = sqlConnection.State

        Try
            If sqlConnection.State = ConnectionState.Closed Then sqlConnection.Open()
            ' Runs after Open and before execution, with the command's text and parameters already
            ' complete.
            qualifyParameterDBCommand(sqlCommand)

            sqlReader = sqlCommand.ExecuteReader(CommandBehavior.Default)

            While sqlReader.Read
                ' A new object per row is required because the list stores references; reusing one
                ' instance would leave every list entry pointing at the last row.
                mTempItem = New userInfo

                With mTempItem
                    .vID = sqlReader("ID").ToString
                    .vLoginID = sqlReader("loginID").ToString
                    .vPassword = sqlReader("password").ToString
                    .vFirstName = sqlReader("firstName").ToString
                    .vLastName = sqlReader("lastName").ToString
                    .vJobTitle = sqlReader("jobTitle").ToString
                    .vPhoneNo = sqlReader("phoneNo").ToString
                    .vStreetNumber = sqlReader("streetNumber").ToString
                    .vStreetName = sqlReader("streetName").ToString
                    .vAddress = sqlReader("address").ToString
                    .vCity = sqlReader("city").ToString
                    .vState = sqlReader("state").ToString
                    .vZip = sqlReader("zip").ToString
                    ' These columns are assigned without a fallback. A DBNull or a value that
                    ' cannot convert raises an exception, which jumps to the outer Catch and
                    ' empties the whole result.
                    .vStartDate = sqlReader("startDate")
                    .vEndDate = sqlReader("endDate")
                    .vDoRemoveLock = sqlReader("doRemoveLock")
                    .vDoCreatedNewOrder = sqlReader("doCreateNewOrder")
                    .vDoCashier = sqlReader("doCashier")
                    .vDoMgm = sqlReader("doMgm")
                    .vDoViewDailySummary = sqlReader("doViewDailySummary")
                    .vDoSplit = sqlReader("doSplit")
                    .vDoCash = sqlReader("doCash")
                    .vDoGift = sqlReader("doGift")
                    .vDoCreditCard = sqlReader("doCreditCard")
                    .vDoCloseOut = sqlReader("doCloseOut")
                    .vDoOtherCard = sqlReader("doOtherCard")
                    .vDoModifyOtherOrder = sqlReader("doModifyOtherOrder")
                    .vDoDiscount = sqlReader("doDiscount")
                    .vDoChangePriceDown = sqlReader("doChangePriceDown")
                    .vDoVoidOrder = sqlReader("doVoidOrder")
                    .vDoOpenCloseOrder = sqlReader("doOpenCloseOrder")
                    .vDoMiscPayment = sqlReader("doMiscPayment")
                    .vHourRate = sqlReader("hourRate")
                    .vOverTimeHourRate = sqlReader("overTimeHourRate")
                    .vShiftID = sqlReader("shiftID").ToString()
                    .vFingerPrint = sqlReader("fingerPrint").ToString()
                    ' valDB is given a fallback for these columns: 0 for most of them and -1 for
                    ' doOpenCashDrawer, doChangeTable and doTipAndServiceCh. Keep those fallbacks
                    ' if the column list changes.
                    .vDoViewReport = valDB(sqlReader("doViewReport"), 0)
                    .vDoBoss = valDB(sqlReader("doBoss"), 0)
                    .vDoRePrint = valDB(sqlReader("doRePrint"), 0)
                    ' Only this column has its own guard. If it is missing or fails to convert,
                    ' the error is swallowed and vLastUpdateTime keeps whatever the new userInfo
                    ' holds, while the rest of the row still loads.
                    Try
                        .vLastUpdateTime = sqlReader("lastUpdateTime")
                    Catch ex As Exception

                    End Try

                    .vDoManageEmployee = valDB(sqlReader("doManageEmployee"), 0)
                    .vDoDeleteDish = valDB(sqlReader("doDeleteDish"), 0)
                    .vDoOpenCashDrawer = valDB(sqlReader("doOpenCashDrawer"), -1)
                    .vDoChangeTable = valDB(sqlReader("doChangeTable"), -1)
                    .vXmlInfo = sqlReader("xmlInfo").ToString
                    .vDoBackOffice = valDB(sqlReader("doBackOffice"), 0)
                    ' The column name is doTipAndServiceCh, which differs from the property name.
                    ' The reader is indexed by column name, so renaming either side must keep them
                    ' matched.
                    .vDoTipAndServiceCharge = valDB(sqlReader("doTipAndServiceCh"), -1)
                    .vDoNotShowOnTimeCard = valDB(sqlReader("doNotShowOnTimeCard"), 0)
                    .vUnActive = valDB(sqlReader("unActive"), 0)
                    .vAutoSignInSignOut = valDB(sqlReader("autoSignInSignOut"), 0)
                    .vIsUseTipCredit = valDB(sqlReader("isUseTipCredit"), 0)
                    .vDoNotAskReportTip = valDB(sqlReader("doNotAskReportTip"), 0)
                    .vDoShutOffProgram = valDB(sqlReader("doShutOffProgram"), 0)
                    .vDoSystemSetting = valDB(sqlReader("doSystemSetting"), 0)
                    .vLunchHourRate = valDB(sqlReader("lunchHourRate"), 0)
                    .vLunchOTHourRate = valDB(sqlReader("LunchOTHourRate"), 0)

                    .vDinnerTipRate = valDB(sqlReader("dinnerTipRate"), 0)
                    .vLunchTipRate = valDB(sqlReader("lunchTipRate"), 0)
                    .vDoManageTimeCardReport = valDB(sqlReader("doTimeCardReport"), 0)
                    ' These values are computed by userInfo's own getters rather than read from
                    ' columns. They run last, after every column, including xmlInfo, has been
                    ' copied onto the object, so whatever they read from it is already filled.
                    .vDoHost = .getDoHost
                    .vDoNotPrintSaleReportAfterSignOut = .getDoNotPrintSaleReportAfterSignOut
                    .vDoNotAllowUseTerminalNo = .getDoNotAllowUseTerminalNo()
                    .vDoCombine = .getDoCombine()
                    .vDoScaleItem = .getDoScaleItem()
                    .vDoEditMenu = .getDoEditMenu
                End With
                mList.Add(mTempItem)
            End While

            ' The reader is closed here, inside the Try. The connection itself is closed in
            ' Finally.
            sqlReader.Close()
        Catch ex As Exception
            ' A row that fails partway would otherwise leave earlier rows in the list, so the list
            ' is replaced to make failure always look like "no rows".
            mList = New List(Of userInfo)
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If sqlConState = ConnectionState.Closed Then sqlConnection.Close()
        End Try

        getAllUserInfo = mList
    End Function

    ''' <summary>
    ''' Returns the table sections whose orderType equals initOrderType, using the restaurant
    ''' connection. The match is exact on the parameter value. An empty string is bound as-is rather
    ''' than skipping the filter, so it returns only sections stored with an empty orderType. On
    ''' error, an empty list is returned.
    ''' </summary>
    Public Function getAllTableSection(initOrderType As String) As List(Of tableSection)
        Dim mTempItem As New tableSection
        Dim sqlStr As New Text.StringBuilder

        Dim mList As New List(Of tableSection)
        Dim sqlConnection As Common.DbConnection
        Dim sqlCommand As Common.DbCommand

        Dim sqlReader As Common.DbDataReader

        sqlConnection = DBfactory.CreateConnection
        sqlConnection.ConnectionString = rstConString

        sqlCommand = sqlConnection.CreateCommand
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConnection

        ' The column list is explicit, so any tableSection field not selected here stays at its
        ' default on the returned objects.
        sqlStr.Append("SELECT [sectionID],[name1],[name2],[imagePath],[color],[orderType] FROM [restaurantPos].[dbo].[tableSection] where orderType = ?")

        sqlCommand.CommandText = sqlStr.ToString
        Call cmdParameterAdd("@orderType", DbType.String, initOrderType, sqlCommand)

        Dim sqlConState As ConnectionState = sqlConnection.State

        Try
            If sqlConnection.State = ConnectionState.Closed Then sqlConnection.Open()
            qualifyParameterDBCommand(sqlCommand)

            sqlReader = sqlCommand.ExecuteReader(CommandBehavior.Default)

            While sqlReader.Read
                ' A fresh instance per row, for the same reason as in getAllUserInfo; the instance
                ' made at declaration is never added.
                mTempItem = New tableSection
                mTempItem.vSectionID = sqlReader("sectionID").ToString
                mTempItem.vName1 = sqlReader("name1").ToString
                mTempItem.vName2 = sqlReader("name2").ToString
                mTempItem.vImagePath = sqlReader("imagePath").ToString
                mTempItem.vColor = sqlReader("color").ToString
                mTempItem.vOrderType = sqlReader("orderType").ToString
                mList.Add(mTempItem)
            End While

            sqlReader.Close()
        Catch ex As Exception
            ' The list is discarded on error, matching getAllUserInfo, so callers never see
            ' partial results from this method.
            mList = New List(Of tableSection)
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If sqlConState = ConnectionState.Closed Then sqlConnection.Close()
        End Try

        getAllTableSection = mList
    End Function


    ''' <summary>
    ''' Looks up one section by sectionID and returns it, or a default tableSection when nothing
    ''' matches or an error occurs. It connects with empConString while naming the restaurantPos
    ''' database explicitly in the query.
    ''' </summary>
    Public Function getSingleTableSection(initID As String) As tableSection
        Dim mTempItem As New tableSection
        Dim sqlStr As New Text.StringBuilder


        Dim sqlConnection As Common.DbConnection
        Dim sqlCommand As Common.DbCommand

        Dim sqlReader As Common.DbDataReader

        sqlConnection = DBfactory.CreateConnection
        sqlConnection.ConnectionString = empConString

        sqlCommand = sqlConnection.CreateCommand
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConnection

        sqlStr.Append("SELECT [sectionID],[name1],[name2],[imagePath],[color],[orderType] FROM [restaurantPos].[dbo].[tableSection] where [sectionID] = ?")
        ' The parameter is added before CommandText is set. Order between these two steps does not
        ' matter, since both happen before execution.
        Call cmdParameterAdd("@sectionID", DbType.String, initID, sqlCommand)
        sqlCommand.CommandText = sqlStr.ToString

        Dim sqlConState As ConnectionState = sqlConnection.State

        Try
            If sqlConnection.State = ConnectionState.Closed Then sqlConnection.Open()
            qualifyParameterDBCommand(sqlCommand)

            sqlReader = sqlCommand.ExecuteReader(CommandBehavior.Default)

            ' The same object is overwritten on each row, so if several rows share the sectionID,
            ' the last row read is the one returned. With no rows, the fields stay as constructed.
            While sqlReader.Read

                mTempItem.vSectionID = sqlReader("sectionID").ToString
                mTempItem.vName1 = sqlReader("name1").ToString
                mTempItem.vName2 = sqlReader("name2").ToString
                mTempItem.vImagePath = sqlReader("imagePath").ToString
                mTempItem.vColor = sqlReader("color").ToString
                mTempItem.vOrderType = sqlReader("orderType").ToString
            End While

            sqlReader.Close()
        Catch ex As Exception
            ' The partially filled object is replaced, so a failure mid-row cannot return a mix of
            ' row values and defaults.
            mTempItem = New tableSection
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If sqlConState = ConnectionState.Closed Then sqlConnection.Close()
        End Try

        getSingleTableSection = mTempItem
    End Function

    ''' <summary>
    ''' Returns tableLayout rows sorted by name, filtered by section, by order type, or not at all.
    ''' The section filter takes precedence: with initSectionID "A" and initOrderType "dineIn", only
    ''' "where section = ?" is applied and the order type is ignored. With both empty, every row is
    ''' returned.
    ''' </summary>
    Public Function getTableSetting(Optional initSectionID As String = "", Optional initOrderType As String = "") As List(Of table)
        Dim sqlStr As New Text.StringBuilder
        Dim sqlConnection As Common.DbConnection
        Dim sqlCommand As Common.DbCommand
        Dim sqlReader As Common.DbDataReader

        sqlConnection = DBfactory.CreateConnection
        sqlConnection.ConnectionString = rstConString

        sqlCommand = sqlConnection.CreateCommand
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConnection

        Dim mTempItem As table
        Dim mTableList As New List(Of table)

        sqlStr.Append("SELECT [ID],[name],[section],[room],[numSeat]")
        sqlStr.Append(" ,[floor],[positionTop],[positionLeft]")
        sqlStr.Append(" ,[width],[height],[imagePath],[fontSize],[type],[tableGroup],[subSection],[orderType],[shape]")
        sqlStr.Append(" FROM [restaurantPos].[dbo].[tableLayout] ")

        If initSectionID <> "" Then
            sqlStr.Append(" Where section = ? ")
            Call cmdParameterAdd("@section", DbType.String, initSectionID, sqlCommand)
        ElseIf initOrderType <> "" Then

            ' This test repeats what the ElseIf already guarantees, so exactly one "?" and one
            ' parameter are added whenever a filter is applied.
            If initOrderType <> "" And initSectionID = "" Then
                sqlStr.Append(" Where orderType = ?")
                Call cmdParameterAdd("@orderType", DbType.String, initOrderType, sqlCommand)
            End If
        End If

        ' The ORDER BY is appended after the optional WHERE clause, which keeps the SQL valid in
        ' all three cases.
        sqlStr.Append(" order by name ASC")

        sqlCommand.CommandText = sqlStr.ToString
        Dim sqlConState As ConnectionState = sqlConnection.State

        Try
            If sqlConnection.State = ConnectionState.Closed Then sqlConnection.Open()
            qualifyParameterDBCommand(sqlCommand)

            sqlReader = sqlCommand.ExecuteReader(CommandBehavior.Default)

            While sqlReader.Read
                mTempItem = New table

                mTempItem.vID = sqlReader("ID").ToString
                mTempItem.vName = sqlReader("name").ToString
                mTempItem.vSection = sqlReader("section").ToString
                mTempItem.vRoom = sqlReader("room").ToString
                ' numSeat, floor, position, size and fontSize are assigned directly, so a DBNull
                ' in any of them ends the read in the Catch. Only type and shape fall back to 0
                ' through valDB.
                mTempItem.vNumSeats = sqlReader("numseat")

                mTempItem.vFloor = sqlReader("floor")
                mTempItem.vPositionTop = sqlReader("positionTop")
                mTempItem.vPositionLeft = sqlReader("positionLeft")
                mTempItem.vWidth = sqlReader("width")
                mTempItem.vHeight = sqlReader("height")
                mTempItem.vImagePath = sqlReader("imagePath").ToString
                mTempItem.vFontSize = sqlReader("fontSize")
                mTempItem.vType = valDB(sqlReader("type"), 0)
                mTempItem.vTableGroup = sqlReader("tableGroup").ToString
                mTempItem.vSubSection = sqlReader("subSection").ToString
                mTempItem.vOrderType = sqlReader("orderType").ToString
                mTempItem.vShape = valDB(sqlReader("shape"), 0)
                ' The hide column is written by addNewTableDB but is not selected here, so vHide
                ' on these objects is never loaded from the database.
                mTableList.Add(mTempItem)
            End While

            sqlReader.Close()
        Catch ex As Exception
            ' Unlike the other list readers, the list is not reset here. After an error, the
            ' caller receives whatever rows were read before the failure.
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If sqlConState = ConnectionState.Closed Then sqlConnection.Close()
        End Try

        getTableSetting = mTableList
    End Function


    ''' <summary>
    ''' Reports whether any tableLayout row has the given ID. mExist starts as False, the Boolean
    ''' default, and becomes True on the first row read. An error also yields False, so False can
    ''' mean either "absent" or "lookup failed".
    ''' </summary>
    Public Function isTableExist(initID As String) As Boolean
        Dim sqlStr As New Text.StringBuilder
        Dim sqlConnection As Common.DbConnection
        Dim sqlCommand As Common.DbCommand
        Dim sqlReader As Common.DbDataReader

        sqlConnection = DBfactory.CreateConnection
        sqlConnection.ConnectionString = rstConString

        sqlCommand = sqlConnection.CreateCommand
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConnection

        Dim mExist As Boolean
        sqlStr.Append("SELECT [ID]  FROM [restaurantPos].[dbo].[tableLayout] where ID = ?")
        Call cmdParameterAdd("@ID", DbType.String, initID, sqlCommand)

        sqlCommand.CommandText = sqlStr.ToString
        Dim sqlConState As ConnectionState = sqlConnection.State

        Try
            If sqlConnection.State = ConnectionState.Closed Then sqlConnection.Open()
            qualifyParameterDBCommand(sqlCommand)

            sqlReader = sqlCommand.ExecuteReader(CommandBehavior.Default)

            ' The loop reads every matching row, but the result is the same for one match or
            ' several.
            While sqlReader.Read
                mExist = True
            End While

            sqlReader.Close()
        Catch ex As Exception
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If sqlConState = ConnectionState.Closed Then sqlConnection.Close()
        End Try

        isTableExist = mExist
    End Function

    ''' <summary>
    ''' Same pattern as isTableExist, applied to tableSection.sectionID. An error explicitly forces
    ''' False after displayError is called.
    ''' </summary>
    Public Function isTableSectionExist(initID As String) As Boolean
        Dim sqlStr As New Text.StringBuilder
        Dim sqlConnection As Common.DbConnection
        Dim sqlCommand As Common.DbCommand
        Dim sqlReader As Common.DbDataReader

        sqlConnection = DBfactory.CreateConnection
        sqlConnection.ConnectionString = rstConString

        sqlCommand = sqlConnection.CreateCommand
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConnection
        Dim mExist As Boolean
        sqlStr.Append("SELECT [sectionID] FROM [restaurantPos].[dbo].[tableSection] where [sectionID] = ?")
        Call cmdParameterAdd("@sectionID", DbType.String, initID, sqlCommand)

        sqlCommand.CommandText = sqlStr.ToString
        Dim sqlConState As ConnectionState = sqlConnection.State

        Try
            If sqlConnection.State = ConnectionState.Closed Then sqlConnection.Open()
            qualifyParameterDBCommand(sqlCommand)

            sqlReader = sqlCommand.ExecuteReader(CommandBehavior.Default)

            While sqlReader.Read
                mExist = True

            End While

            sqlReader.Close()
        Catch ex As Exception
            mExist = False
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If sqlConState = ConnectionState.Closed Then sqlConnection.Close()
        End Try

        isTableSectionExist = mExist
    End Function

    ''' <summary>
    ''' Writes only name, position, size and fontSize back to the tableLayout row with the table's
    ''' ID. Section, room, floor, type, shape and the other columns are left untouched, so moving a
    ''' table between sections needs another path.
    ''' </summary>
    Public Function updateExistTableDB(initTable As table) As Boolean
        Dim sqlStr As New Text.StringBuilder
        Dim sqlConnection As Common.DbConnection
        Dim sqlCommand As Common.DbCommand


        sqlConnection = DBfactory.CreateConnection
        sqlConnection.ConnectionString = rstConString

        sqlCommand = sqlConnection.CreateCommand
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConnection

        sqlStr.Append("UPDATE [restaurantPos].[dbo].[tableLayout]")
        sqlStr.Append(" SET [name] = ? ,[positionTop] = ?,[positionLeft] = ?")
        sqlStr.Append(" ,[width] = ?,[height] = ? ,[fontSize] = ?  WHERE [ID] = ?")
        ' Parameters must be added in exactly the order of the "?" placeholders: name, top, left,
        ' width, height, fontSize, and then ID for the WHERE clause. Reordering these calls would
        ' silently bind values to the wrong columns.
        Call cmdParameterAdd("@name", DbType.String, initTable.vName, sqlCommand)
        Call cmdParameterAdd("@positionTop", DbType.Double, initTable.vPositionTop, sqlCommand)
        Call cmdParameterAdd("@positionLeft", DbType.Double, initTable.vPositionLeft, sqlCommand)
        Call cmdParameterAdd("@width", DbType.Double, initTable.vWidth, sqlCommand)
        Call cmdParameterAdd("@height", DbType.Double, initTable.vHeight, sqlCommand)
        Call cmdParameterAdd("@fontSize", DbType.Int32, initTable.vFontSize, sqlCommand)
        Call cmdParameterAdd("@ID", DbType.String, initTable.vID, sqlCommand)

        Dim mUpdateSuccess As Boolean
        sqlCommand.CommandText = sqlStr.ToString
        Dim sqlConState As ConnectionState = sqlConnection.State

        Try
            If sqlConnection.State = ConnectionState.Closed Then sqlConnection.Open()
            qualifyParameterDBCommand(sqlCommand)
            Dim nOfRowEffected As Integer = sqlCommand.ExecuteNonQuery

            ' Success means exactly one row changed. A missing ID gives 0 and returns False. If
            ' several rows share the ID, all of them are still updated, but the method also
            ' returns False.
            If nOfRowEffected = 1 Then
                mUpdateSuccess = True
            Else
                mUpdateSuccess = False
            End If
        Catch ex As Exception
            mUpdateSuccess = False
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If sqlConState = ConnectionState.Closed Then sqlConnection.Close()
        End Try

        updateExistTableDB = mUpdateSuccess
    End Function

    ''' <summary>
    ''' Inserts a complete tableLayout row from the table object and returns True only when exactly
    ''' one row was inserted. Any database error, such as a rejected duplicate ID, is shown through
    ''' displayError and returns False. isTableExist can be used beforehand to choose between this
    ''' method and updateExistTableDB.
    ''' </summary>
    Public Function addNewTableDB(initTable As table) As Boolean
        Dim sqlStr As New Text.StringBuilder
        Dim sqlConnection As Common.DbConnection
        Dim sqlCommand As Common.DbCommand

        sqlConnection = DBfactory.CreateConnection
        sqlConnection.ConnectionString = rstConString

        sqlCommand = sqlConnection.CreateCommand
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConnection

        sqlStr.Append("INSERT INTO [restaurantPos].[dbo].[tableLayout]")
        sqlStr.Append(" ([ID],[name],[section],[room],[floor],[positionTop]")
        ' The columns here, the 18 placeholders below and the 18 cmdParameterAdd calls are matched
        ' by position. Adding or removing a column means editing all three in the same place in
        ' the sequence.
        sqlStr.Append(" ,[positionLeft],[width],[height],[fontSize],[orderType],[type],[shape],[tableGroup] ,[numSeat],[imagePath],[hide],[subSection]) VALUES")
        sqlStr.Append(" (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")

        Call cmdParameterAdd("@ID", DbType.String, initTable.vID, sqlCommand)
        Call cmdParameterAdd("@name", DbType.String, initTable.vName, sqlCommand)
        Call cmdParameterAdd("@section", DbType.String, initTable.vSection, sqlCommand)
        Call cmdParameterAdd("@room", DbType.String, initTable.vRoom, sqlCommand)
        ' floor is sent as a string, while the other numeric layout values are typed Double or
        ' Int32.
        Call cmdParameterAdd("@floor", DbType.String, initTable.vFloor, sqlCommand)
        Call cmdParameterAdd("@positionTop", DbType.Double, initTable.vPositionTop, sqlCommand)
        Call cmdParameterAdd("@positionLeft", DbType.Double, initTable.vPositionLeft, sqlCommand)
        Call cmdParameterAdd("@width", DbType.Double, initTable.vWidth, sqlCommand)
        Call cmdParameterAdd("@height", DbType.Double, initTable.vHeight, sqlCommand)
        Call cmdParameterAdd("@fontSize", DbType.Int32, initTable.vFontSize, sqlCommand)
        Call cmdParameterAdd("@orderType", DbType.String, initTable.vOrderType, sqlCommand)
        Call cmdParameterAdd("@type", DbType.Int32, initTable.vType, sqlCommand)
        Call cmdParameterAdd("@shape", DbType.Int32, initTable.vShape, sqlCommand)
        Call cmdParameterAdd("@tableGroup", DbType.String, initTable.vTableGroup, sqlCommand)
        ' The parameter is named @numSeats for the numSeat column. With positional "?"
        ' placeholders, only its position in the sequence links it to the column.
        Call cmdParameterAdd("@numSeats", DbType.Int32, initTable.vNumSeats, sqlCommand)
        Call cmdParameterAdd("@imagePath", DbType.String, initTable.vImagePath, sqlCommand)
        ' vHide is stored here even though getTableSetting does not read it back.
        Call cmdParameterAdd("@hide", DbType.Boolean, initTable.vHide, sqlCommand)
        Call cmdParameterAdd("@subSection", DbType.String, initTable.vSubSection, sqlCommand)

        Dim mAddNewSuccess As Boolean

        sqlCommand.CommandText = sqlStr.ToString
        Dim sqlConState As ConnectionState = sqlConnection.State

        Try
            If sqlConnection.State = ConnectionState.Closed Then sqlConnection.Open()
            qualifyParameterDBCommand(sqlCommand)

            Dim nOfRowEffected As Integer = sqlCommand.ExecuteNonQuery

            ' ExecuteNonQuery returns the number of rows inserted; a single-row VALUES insert that
            ' succeeds reports 1.
            If nOfRowEffected = 1 Then
                mAddNewSuccess = True
            Else
                mAddNewSuccess = False
            End If

        Catch ex As Exception
            mAddNewSuccess = False
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If sqlConState = ConnectionState.Closed Then sqlConnection.Close()
        End Try

        addNewTableDB = mAddNewSuccess
    End Function

    ''' <summary>
    ''' Inserts one tableSection row with all six of its fields and reports True when exactly one
    ''' row was added. Errors are shown through displayError and give False. isTableSectionExist can
    ''' be used first to avoid inserting a sectionID that already exists.
    ''' </summary>
    Public Function addNewTableSection(initTableSection As tableSection) As Boolean
        Dim sqlStr As New Text.StringBuilder
        Dim sqlConnection As Common.DbConnection
        Dim sqlCommand As Common.DbCommand

        sqlConnection = DBfactory.CreateConnection
        sqlConnection.ConnectionString = rstConString

        sqlCommand = sqlConnection.CreateCommand
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConnection

        sqlStr.Append("INSERT INTO [restaurantPos].[dbo].[tableSection] ")
        sqlStr.Append(" ([sectionID],[name1] ,[name2],[imagePath],[color],[orderType])")
        sqlStr.Append(" VALUES(?,?,?,?,?,?)")

        ' The six parameters follow the column order of the INSERT (sectionID, name1, name2,
        ' imagePath, color, orderType), which the positional placeholders require.
        With initTableSection
            Call cmdParameterAdd("@sectionID", DbType.String, .vSectionID, sqlCommand)
            Call cmdParameterAdd("@name1", DbType.String, .vName1, sqlCommand)
            Call cmdParameterAdd("@name2", DbType.String, .vName2, sqlCommand)
            Call cmdParameterAdd("@imagePath", DbType.String, .vImagePath, sqlCommand)
            Call cmdParameterAdd("@color", DbType.String, .vColor, sqlCommand)
            Call cmdParameterAdd("@orderType", DbType.String, .vOrderType, sqlCommand)
        End With

        Dim mAddNewSuccess As Boolean

        sqlCommand.CommandText = sqlStr.ToString
        Dim sqlConState As ConnectionState = sqlConnection.State

        Try
            If sqlConnection.State = ConnectionState.Closed Then sqlConnection.Open()
            qualifyParameterDBCommand(sqlCommand)

            Dim nOfRowEffected As Integer = sqlCommand.ExecuteNonQuery

            If nOfRowEffected = 1 Then
                mAddNewSuccess = True
            Else
                mAddNewSuccess = False
            End If

        Catch ex As Exception
            ' The flag is reset explicitly, so an exception thrown after ExecuteNonQuery returned
            ' still reports failure.
            mAddNewSuccess = False
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If sqlConState = ConnectionState.Closed Then sqlConnection.Close()
        End Try

        addNewTableSection = mAddNewSuccess
    End Function
End Class

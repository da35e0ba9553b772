' Reads and writes restaurant table-layout rows, table sections and employee records through
' DbCommand objects built from DBfactory. Each public method creates its own connection, either
' rstConString for the restaurant tables or empConString for employee data. It then fills a text
' command with positional ? placeholders and adds parameters through cmdParameterAdd in the same
' order. It opens the connection, calls qualifyParameterDBCommand and then executes. Failures go
' to displayError and end in a neutral result, False or a freshly constructed object, so callers
' cannot tell a database error from a missing row.
Imports System.Data.Common

Partial Public Class dbService


#Region "other"
    ''' <summary>
    ''' Updates one tableSection row identified by vSectionID and returns True only when exactly one
    ''' row changes. No match (0 rows) and an exception both give False. Every value, the key
    ''' included, is bound as DbType.String.
    ''' </summary>
    Public Function updateExistTableSection(ByVal initTableSection As tableSection) As Boolean
        Dim mFunctionReturnValue As Boolean

        Dim mSql As String
        Dim mCmd As DbCommand
        Dim mConnection As DbConnection
        Dim myState As ConnectionState
        mConnection = DBfactory.CreateConnection()
        mConnection.ConnectionString = rstConString
        mCmd = mConnection.CreateCommand
        mCmd.CommandType = CommandType.Text
        mCmd.Connection = mConnection
        mSql = ""

        ' The placeholders are positional ?, so the parameter names below are only labels. The
        ' cmdParameterAdd calls must stay in the same order as the ? marks in SET and then WHERE,
        ' or values land in the wrong columns.
        mSql = "UPDATE [restaurantPos].[dbo].[tableSection]"
        mSql = mSql + " SET [name1] = ? ,[name2] = ?,[imagePath] = ? ,[color] = ?,[orderType]= ?"
        mSql = mSql + " WHERE [sectionID] = ?"

        With initTableSection
            cmdParameterAdd("@name1", DbType.String, .vName1, mCmd)
            cmdParameterAdd("@name2", DbType.String, .vName2, mCmd)
            cmdParameterAdd("@imagePath", DbType.String, .vImagePath, mCmd)
            cmdParameterAdd("@color", DbType.String, .vColor, mCmd)
            cmdParameterAdd("@orderType", DbType.String, .vOrderType, mCmd)
            cmdParameterAdd("@sectionID", DbType.String, .vSectionID, mCmd)
        End With

        mCmd.CommandText = mSql
        ' The connection is created just above, so it starts Closed. Capturing that state makes
        ' the Finally block close it on every path, including after an exception.
        myState = mConnection.State
        Try
            If mConnection.State = ConnectionState.Closed Then mConnection.Open()
            ' qualifyParameterDBCommand runs after the connection is open and right before
            ' execution, and each method in this class keeps that order.
            qualifyParameterDBCommand(mCmd)

            If mCmd.ExecuteNonQuery = 1 Then
                mFunctionReturnValue = True
            Else
                mFunctionReturnValue = False
            End If

        Catch ex As Exception
            mFunctionReturnValue = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If myState = ConnectionState.Closed Then mConnection.Close()
        End Try

        Return mFunctionReturnValue
    End Function
    ''' <summary>
    ''' Acts as an upsert for a table layout entry. If isTableExist finds vID, it rewrites the row
    ''' with updateExistTableDB; otherwise it inserts it with addNewTableDB. The existence check and
    ''' the write are two separate calls, each handling its own connection. The result stays False
    ''' unless the chosen call returns True.
    ''' </summary>
    Public Function updateMyTableSetting(ByVal initTable As table) As Boolean
        Dim mFunctionReturnValue As Boolean
        If isTableExist(initTable.vID) = True Then
            If updateExistTableDB(initTable) = True Then
                mFunctionReturnValue = True
            End If
        Else
            If addNewTableDB(initTable) = True Then mFunctionReturnValue = True
        End If
        Return mFunctionReturnValue
    End Function
    ''' <summary>
    ''' Deletes the tableLayout row whose ID matches. The result is True only if exactly one row was
    ''' removed. With no match, or when an exception is caught, mFunctionReturnValue is never set
    ''' and so returns its default False.
    ''' </summary>
    Public Function deleteMyTableDB(ByVal initID As String) As Boolean
        Dim mFunctionReturnValue As Boolean

        Dim mSql As String
        Dim mCmd As DbCommand
        Dim mConnection As DbConnection
        Dim myState As ConnectionState
        mConnection = DBfactory.CreateConnection()
        mConnection.ConnectionString = rstConString
        mCmd = mConnection.CreateCommand
        mCmd.CommandType = CommandType.Text
        mCmd.Connection = mConnection
        mSql = ""

        mSql = "DELETE FROM [restaurantPos].[dbo].[tableLayout] Where ID = ?"

        cmdParameterAdd("@ID", DbType.String, initID, mCmd)

        mCmd.CommandText = mSql
        myState = mConnection.State
        Try
            If mConnection.State = ConnectionState.Closed Then mConnection.Open()
            qualifyParameterDBCommand(mCmd)

            If mCmd.ExecuteNonQuery = 1 Then
                mFunctionReturnValue = True
            Else
                mFunctionReturnValue = False
            End If

        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If myState = ConnectionState.Closed Then mConnection.Close()
        End Try

        Return mFunctionReturnValue
    End Function
    ''' <summary>
    ''' Deletes one tableSection row by sectionID, with the same rule of exactly one row affected,
    ''' otherwise False. Only the tableSection row is removed here. Nothing in this method touches
    ''' tableLayout rows.
    ''' </summary>
    Public Function deleteTableSection(ByVal initID As String) As Boolean
        Dim mFunctionReturnValue As Boolean

        Dim mSql As String
        Dim mCmd As DbCommand
        Dim mConnection As DbConnection
        Dim myState As ConnectionState
        mConnection = DBfactory.CreateConnection()
        mConnection.ConnectionString = rstConString
        mCmd = mConnection.CreateCommand
        mCmd.CommandType = CommandType.Text
        mCmd.Connection = mConnection
        mSql = ""

        mSql = "DELETE FROM [restaurantPos].[dbo].[tableSection] Where sectionID = ?"

        cmdParameterAdd("@sectionID", DbType.String, initID, mCmd)

        mCmd.CommandText = mSql
        myState = mConnection.State
        Try
            If mConnection.State = ConnectionState.Closed Then mConnection.Open()
            qualifyParameterDBCommand(mCmd)

            If mCmd.ExecuteNonQuery = 1 Then
                mFunctionReturnValue = True
            Else
                mFunctionReturnValue = False
            End If

        Catch ex As Exception
            mFunctionReturnValue = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If myState = ConnectionState.Closed Then mConnection.Close()
        End Try

        Return mFunctionReturnValue
    End Function
    ''' <summary>
    ''' Loads a subset of the tableLayout columns for one ID into a new table object. With no
    ''' matching row the object keeps its constructor defaults. If several rows matched, each Read
    ''' overwrites the fields and the last row wins.
    ''' </summary>
    Public Function getPartTableInfo(ByVal initID As String) As table
        Dim mFunctionReturnValue As table

        Dim mSql As String
        Dim mCmd As DbCommand
        Dim mConnection As DbConnection
        Dim mReader As DbDataReader

        Dim mTableInfo As table
        mSql = ""
        mTableInfo = New table

        mConnection = DBfactory.CreateConnection()
        mConnection.ConnectionString = rstConString
        mCmd = mConnection.CreateCommand
        mCmd.CommandType = CommandType.Text
        mCmd.Connection = mConnection
        mSql = "SELECT [ID],[numSeat],[imagePath] ,[type],[tableGroup],[subSection],[orderType],[shape] FROM [restaurantPos].[dbo].[tableLayout] where ID = ?"
        cmdParameterAdd("@ID", DbType.String, initID, mCmd)

        mCmd.CommandText = mSql
        Dim mState As ConnectionState = mConnection.State
        Try
            If mConnection.State = ConnectionState.Closed Then mConnection.Open()
            qualifyParameterDBCommand(mCmd)
            mReader = mCmd.ExecuteReader(CommandBehavior.Default)
            While mReader.Read()
                With mTableInfo
                    .vID = mReader.Item("ID").ToString
                    ' numSeat goes straight through CInt, while type and shape are passed through
                    ' valDB with 0 as the second argument. A DBNull in numSeat therefore raises an
                    ' exception, and the catch replaces the result with an empty table.
                    .vNumSeats = CInt(mReader.Item("numSeat"))
                    .vImagePath = mReader.Item("imagePath").ToString
                    .vType = CInt(valDB(mReader.Item("type"), 0))
                    .vTableGroup = mReader.Item("tableGroup").ToString
                    .vSubSection = mReader.Item("subSection").ToString
                    .vOrderType = mReader.Item("orderType").ToString
                    .vShape = CInt(valDB(mReader.Item("shape"), 0))
                End With
            End While
            mReader.Close()
        Catch ex As Exception
            ' Discards any fields already copied, so a failure part-way through a row never
            ' returns a half-filled object.
            mTableInfo = New table
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If mState = ConnectionState.Closed Then mConnection.Close()
        End Try

        mFunctionReturnValue = mTableInfo
        Return mFunctionReturnValue
    End Function
    ''' <summary>
    ''' Writes the layout fields of an existing table, including section and hide, matched by vID.
    ''' It does not insert: an unknown ID affects 0 rows and returns False. numSeat, type and shape
    ''' are bound as Int32 and hide as Boolean, so the parameter types differ from the all-string
    ''' binding in updateExistTableSection.
    ''' </summary>
    Public Function updatePartTableInfo(ByVal initTable As table) As Boolean
        Dim mFunctionReturnValue As Boolean

        Dim mSql As String
        Dim mCmd As DbCommand
        Dim mConnection As DbConnection
        Dim myState As ConnectionState
        mConnection = DBfactory.CreateConnection()
        mConnection.ConnectionString = rstConString
        mCmd = mConnection.CreateCommand
        mCmd.CommandType = CommandType.Text
        mCmd.Connection = mConnection
        mSql = ""

        mSql = "UPDATE [restaurantPos].[dbo].[tableLayout]"
        ' There are ten placeholders in total, nine in SET and @ID last for the WHERE clause, and
        ' they match the ten cmdParameterAdd calls in order.
        mSql = mSql + " SET [section] = ? , [numSeat] = ?,[imagePath] = ?,[type] = ? , [tableGroup] = ?, [hide] = ?,[subSection] = ?,[orderType] = ?,[shape] = ?"
        mSql = mSql + " WHERE [ID] = ?"

        cmdParameterAdd("@section", DbType.String, initTable.vSection, mCmd)
        cmdParameterAdd("@numSeat", DbType.Int32, initTable.vNumSeats, mCmd)
        cmdParameterAdd("@imagePath", DbType.String, initTable.vImagePath, mCmd)
        cmdParameterAdd("@type", DbType.Int32, initTable.vType, mCmd)
        cmdParameterAdd("@tableGroup", DbType.String, initTable.vTableGroup, mCmd)
        cmdParameterAdd("@hide", DbType.Boolean, initTable.vHide, mCmd)
        cmdParameterAdd("@subSection", DbType.String, initTable.vSubSection, mCmd)
        cmdParameterAdd("@orderType", DbType.String, initTable.vOrderType, mCmd)
        cmdParameterAdd("@shape", DbType.Int32, initTable.vShape, mCmd)
        cmdParameterAdd("@ID", DbType.String, initTable.vID, mCmd)

        mCmd.CommandText = mSql
        myState = mConnection.State
        Try
            If mConnection.State = ConnectionState.Closed Then mConnection.Open()
            qualifyParameterDBCommand(mCmd)

            If mCmd.ExecuteNonQuery = 1 Then
                mFunctionReturnValue = True
            Else
                mFunctionReturnValue = False
            End If

        Catch ex As Exception
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If myState = ConnectionState.Closed Then mConnection.Close()
        End Try

        Return mFunctionReturnValue
    End Function

    ' employee

    Public Function getSingleUser(ByVal initUserID As String, Optional ByVal initIsShowMsg As Boolean = True, Optional ByVal initLoginID As String = "") As userInfo
        Dim mFunctionReturnValue As userInfo
        Dim mSql As String
        Dim mCmd As DbCommand
        Dim mConnection As DbConnection
        Dim mReader As DbDataReader
        Dim mUserInfo As New userInfo

        mSql = ""
        mUserInfo = New userInfo
        Dim mParameterDB As String = "@loginID"

        mConnection = DBfactory.CreateConnection()
        mConnection.ConnectionString = empConString
        mCmd = mConnection.CreateCommand
        mCmd.CommandType = CommandType.Text
        mCmd.Connection = mConnection

        ' The last branch binds the empty initUserID under the label @ID1. Since the placeholder
        ' is positional, the label has no effect on the query.
        If initUserID <> "" Then

            mSql = "SELECT * FROM [employeePos].[dbo].[employeeInfo] Where ID = ?"
            cmdParameterAdd("@ID", DbType.String, initUserID, mCmd)

        ElseIf initLoginID <> "" Then
            mSql = "SELECT * FROM [employeePos].[dbo].[employeeInfo] Where loginID = ?"
            cmdParameterAdd(mParameterDB, DbType.String, initLoginID, mCmd)
        Else
            mSql = "SELECT * FROM [employeePos].[dbo].[employeeInfo] Where ID = ?"
            cmdParameterAdd("@ID1", DbType.String, initUserID, mCmd)

        End If

        mCmd.CommandText = mSql
        Dim mState As ConnectionState = mConnection.State
        Try
            If mConnection.State = ConnectionState.Closed Then mConnection.Open()
            qualifyParameterDBCommand(mCmd)
            mReader = mCmd.ExecuteReader(CommandBehavior.Default)
            ' Each matching row overwrites the same userInfo. When nothing matches, the caller
            ' gets a default userInfo, which can be detected by its empty vID.
            While mReader.Read()
                With mUserInfo
                    .vID = mReader.Item("ID").ToString()
                    .vLoginID = mReader.Item("loginID").ToString()
                    .vPassword = mReader.Item("password").ToString()
                    .vFirstName = mReader.Item("firstName").ToString()
                    .vLastName = mReader.Item("lastName").ToString()
                    .vJobTitle = mReader.Item("jobTitle").ToString()
                    .vPhoneNo = mReader.Item("phoneNo").ToString()
                    .vStreetNumber = mReader.Item("streetNumber").ToString()
                    .vStreetName = mReader.Item("streetName").ToString()
                    .vAddress = mReader.Item("address").ToString()
                    .vCity = mReader.Item("city").ToString()
                    .vState = mReader.Item("state").ToString()
                    .vZip = mReader.Item("zip").ToString()
                    ' Columns read with a bare CDate, CBool or CDbl have no fallback. If a
                    ' conversion fails, for example on DBNull, an exception is thrown, the outer
                    ' catch runs, and the whole result becomes an empty userInfo.
                    .vStartDate = CDate(mReader.Item("startDate"))
                    .vEndDate = CDate(mReader.Item("endDate"))
                    .vDoRemoveLock = CBool(mReader.Item("doRemoveLock"))
                    ' Several column names differ from the property names, such as
                    ' doCreateNewOrder to vDoCreatedNewOrder, doTipAndServiceCh and
                    ' doTimeCardReport. Keep the column strings unchanged when renaming
                    ' properties.
                    .vDoCreatedNewOrder = CBool(mReader.Item("doCreateNewOrder"))
                    .vDoCashier = CBool(mReader.Item("doCashier"))
                    .vDoMgm = CBool(mReader.Item("doMgm"))
                    .vDoViewDailySummary = CBool(mReader.Item("doViewDailySummary"))
                    .vDoSplit = CBool(mReader.Item("doSplit"))
                    .vDoCash = CBool(mReader.Item("doCash"))
                    .vDoGift = CBool(mReader.Item("doGift"))
                    .vDoCreditCard = CBool(mReader.Item("doCreditCard"))
                    .vDoCloseOut = CBool(mReader.Item("doCloseOut"))
                    .vDoOtherCard = CBool(mReader.Item("doOtherCard"))
                    .vDoModifyOtherOrder = CBool(mReader.Item("doModifyOtherOrder"))
                    .vDoDiscount = CBool(mReader.Item("doDiscount"))
                    .vDoChangePriceDown = CBool(mReader.Item("doChangePriceDown"))
                    .vDoVoidOrder = CBool(mReader.Item("doVoidOrder"))
                    .vDoOpenCloseOrder = CBool(mReader.Item("doOpenCloseOrder"))
                    .vDoMiscPayment = CBool(mReader.Item("doMiscPayment"))
                    .vHourRate = CDbl(mReader.Item("hourRate"))
                    .vOverTimeHourRate = CDbl(mReader.Item("overTimeHourRate"))
                    .vShiftID = mReader.Item("shiftID").ToString()
                    .vFingerPrint = mReader.Item("fingerPrint").ToString()
                    .vDoViewReport = CBool(valDB(mReader.Item("doViewReport"), 0))
                    .vDoBoss = CBool(valDB(mReader.Item("doBoss"), 0))
                    .vDoRePrint = CBool(valDB(mReader.Item("doRePrint"), 0))
                    ' lastUpdateTime has its own empty catch, so a value CDate cannot convert
                    ' leaves vLastUpdateTime unchanged and does not stop the rest of the row from
                    ' loading.
                    Try
                        .vLastUpdateTime = CDate(mReader.Item("lastUpdateTime"))
                    Catch ex1 As Exception

                    End Try
                    .vDoManageEmployee = CBool(valDB(mReader.Item("doManageEmployee"), 0))
                    .vDoDeleteDish = CBool(valDB(mReader.Item("doDeleteDish"), 0))
                    ' These three flags pass -1 rather than 0 as the second valDB argument.
                    ' CBool(-1) is True and CBool(0) is False, so whenever valDB returns that
                    ' argument, cash-drawer, change-table and tip/service-charge rights come out
                    ' True while the other permissions come out False.
                    .vDoOpenCashDrawer = CBool(valDB(mReader.Item("doOpenCashDrawer"), -1))
                    .vDoChangeTable = CBool(valDB(mReader.Item("doChangeTable"), -1))
                    .vXmlInfo = mReader.Item("xmlInfo").ToString
                    .vDoBackOffice = CBool(valDB(mReader.Item("doBackOffice"), 0))
                    .vDoTipAndServiceCharge = CBool(valDB(mReader.Item("doTipAndServiceCh"), -1))
                    .vDoNotShowOnTimeCard = CBool(valDB(mReader.Item("doNotShowOnTimeCard"), 0))
                    .vUnActive = CBool(valDB(mReader.Item("unActive"), 0))
                    .vAutoSignInSignOut = CBool(valDB(mReader.Item("autoSignInSignOut"), 0))
                    .vIsUseTipCredit = CBool(valDB(mReader.Item("isUseTipCredit"), 0))
                    .vDoNotAskReportTip = CBool(valDB(mReader.Item("doNotAskReportTip"), 0))
                    .vDoShutOffProgram = CBool(valDB(mReader.Item("doShutOffProgram"), 0))
                    .vDoSystemSetting = CBool(valDB(mReader.Item("doSystemSetting"), 0))
                    ' The rate fields take the valDB result without an explicit conversion, unlike
                    ' the CDbl used for hourRate and overTimeHourRate.
                    .vLunchHourRate = valDB(mReader.Item("lunchHourRate"), 0)
                    .vLunchOTHourRate = valDB(mReader.Item("LunchOTHourRate"), 0)
                    .vDinnerTipRate = valDB(mReader.Item("dinnerTipRate"), 0)
                    .vLunchTipRate = valDB(mReader.Item("lunchTipRate"), 0)
                    .vDoManageTimeCardReport = CBool(valDB(mReader.Item("doTimeCardReport"), 0))

                    ' These derived flags are computed by userInfo's own getters after every
                    ' column, including vXmlInfo, has been copied. They must stay below the column
                    ' reads so the getters see this row's values.
                    .vDoHost = .getDoHost()
                    .vDoNotPrintSaleReportAfterSignOut = .getDoNotPrintSaleReportAfterSignOut()
                    .vDoNotAllowUseTerminalNo = .getDoNotAllowUseTerminalNo()
                    .vDoCombine = .getDoCombine()
                    .vDoScaleItem = .getDoScaleItem()
                    .vDoEditMenu = .getDoEditMenu()

                End With
            End While
            mReader.Close()
        Catch ex As Exception
            ' The fresh userInfo replaces anything copied before the failure, matching the
            ' not-found result.
            mUserInfo = New userInfo
            displayError(ex, defineVariable.errorType.sql, initIsShowMsg, "", initIsShowMsg)
        Finally
            If mState = ConnectionState.Closed Then mConnection.Close()
        End Try

        mFunctionReturnValue = mUserInfo
        Return mFunctionReturnValue
    End Function
    ''' <summary>
    ''' Returns True when at least one employeeInfo row has this ID. With no row, the value is never
    ''' set and stays False; after a caught exception it is set to False explicitly. The mUserInfo
    ''' object is created but never filled here. The SELECT * result is only used to test whether a
    ''' row exists.
    ''' </summary>
    Public Function isUserExist(ByVal initUserID As String) As Boolean
        Dim mFunctionReturnValue As Boolean
        Dim mSql As String
        Dim mCmd As DbCommand
        Dim mConnection As DbConnection
        Dim mReader As DbDataReader
        Dim mUserInfo As New userInfo()

        mSql = ""
        mUserInfo = New userInfo

        mConnection = DBfactory.CreateConnection()
        mConnection.ConnectionString = empConString
        mCmd = mConnection.CreateCommand
        mCmd.CommandType = CommandType.Text
        mCmd.Connection = mConnection

        mSql = "SELECT * FROM [employeePos].[dbo].[employeeInfo] Where ID = ?"
        cmdParameterAdd("@ID", DbType.String, initUserID, mCmd)

        mCmd.CommandText = mSql
        Dim mState As ConnectionState = mConnection.State
        Try
            If mConnection.State = ConnectionState.Closed Then mConnection.Open()
            qualifyParameterDBCommand(mCmd)
            mReader = mCmd.ExecuteReader(CommandBehavior.Default)
            While mReader.Read()
                mFunctionReturnValue = True
            End While
            mReader.Close()
        Catch ex As Exception
            mFunctionReturnValue = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If mState = ConnectionState.Closed Then mConnection.Close()
        End Try
        Return mFunctionReturnValue
    End Function
#End Region


End Class

' Builds provider-specific connection strings for a set of point-of-sale databases, and reads and
' writes rows of the terminal table through the provider-neutral DbConnection and DbCommand
' classes. The constructor stores the provider name and credentials, picks the provider factory
' and then fills each connection string from the provider's template. That order must hold,
' because for SQLite the factory step also sets the folder the database files live in. Each table
' method builds SQL with "?" placeholders and adds parameters through cmdParameterAdd in
' placeholder order. It then opens a fresh connection and passes the command through
' qualifyParameterDBCommand, which rewrites the SQL Server-style text and values for the chosen
' provider just before it runs. For SQLite, private SqliteFunction classes supply the SQL Server
' functions that such SQL calls.
Imports System.Data.Common
Imports System.Text

Partial Public Class dbService

    ''' <summary>
    ''' The terminal table methods connect with it; setConnectionString points it at the terminalPos
    ''' database.
    ''' </summary>
    Dim terminalConString As String = ""
    Dim keyConString As String = ""
    Dim languageConString As String = ""
    ''' <summary>
    ''' Set only by the constructor and substituted into every template by setConnectionString, so a
    ''' change made later reaches the connection strings only after setConnectionString runs again.
    ''' </summary>
    Dim sqlUserName As String = ""
    Dim sqlPassword As String = ""
    Dim sqlServerName As String = ""
    ''' <summary>
    ''' Fills [homePath] in the SQLite template: the folder given as the server address, ending in
    ''' a path separator. It starts empty.
    ''' </summary>
    Dim heroHomeDir As String = ""

    ''' <summary>
    ''' Ten connection strings, one per logical database, each built by setConnectionString from the
    ''' same provider template and differing only in the database name.
    ''' </summary>
    Dim rstConString As String
    Dim trnConString As String
    Dim cusConString As String
    Dim empConString As String
    Dim gftConString As String
    Dim rwdConString As String
    Dim logConString As String
    Dim masterConString As String
    Dim invConString As String
    Dim webOrderConString As String

    ''' <summary>
    ''' Provider invariant name given to the constructor. DbProviderFactoriesGetFactory and
    ''' getConnectionStringFormat test it with Contains, while qualifyParameterDBCommand compares it
    ''' with =, so its rewrites apply only when the name equals one of the provider strings it
    ''' lists.
    ''' </summary>
    Dim DBProvideName As String = ""
    Dim DBConnectionString As String = ""
    ''' <summary>
    ''' Bracket characters for quoting identifiers, "[" and "]" unless DbProviderFactoriesGetFactory
    ''' clears both for a provider name it does not recognise.
    ''' </summary>
    Dim DBNameIdentifierPrefix As String = "["
    Dim DBNameIdentifierPostfix As String = "]"

    ''' <summary>
    ''' Logical database names set by setConnectionString; the constructor supplies the defaults
    ''' "restaurantPos" through "master".
    ''' </summary>
    Private localRestaurantPosDBName As String
    Private localTransactionPosDBName As String
    Private localCustomerPosDBName As String
    Private localEmployeePosDBName As String
    Private localGiftCardPosDBName As String
    Private localRewardPosDBName As String
    Private LocalLogPosDBName As String
    Private localInventoryPosDBName As String
    Private localWebOrderPosDBName As String
    Private localMasterDBName As String
    ''' <summary>
    ''' Creates every connection the table methods open. It is set only for SqlClient and SQLite
    ''' names, so those methods need one of these two providers; otherwise CreateConnection is
    ''' called on Nothing before their Try blocks begin.
    ''' </summary>
    Private DBfactory As System.Data.Common.DbProviderFactory


    Dim globleReportSQLTimeOut As Integer = 180
#Region "xml related"

    ''' <summary>
    ''' Order matters here: the provider name and server address are stored before
    ''' DbProviderFactoriesGetFactory runs, because for SQLite it copies the server address into
    ''' heroHomeDir, and that must happen before setConnectionString fills [homePath]. With SQLite
    ''' and a server address of "D:\store\", the restaurant string becomes "Data
    ''' Source=D:\store\restaurantPos.db;...".
    ''' </summary>
    Public Sub New(ByVal iniDBProvideName As String, ByVal initServerAddress As String, ByVal initUserID As String, ByVal initPassword As String)
        MyBase.New()
        DBProvideName = iniDBProvideName
        sqlServerName = initServerAddress
        sqlUserName = initUserID
        sqlPassword = initPassword

        DBfactory = DbProviderFactoriesGetFactory(DBProvideName)

        ' Default database names; calling setConnectionString again with other names points the
        ' same object at different databases.
        setConnectionString("restaurantPos", "transactionPos", "customerPos", "employeePos", "giftCardPos", "rewardPos", "logPos", "inventoryPos", "webOrderPos", "master")
    End Sub

    ''' <summary>
    ''' Rebuilds all connection strings from the current provider, credentials and heroHomeDir. It
    ''' may be called again at any time; the terminal string ignores the names passed and always
    ''' targets terminalPos.
    ''' </summary>
    Public Sub setConnectionString(ByVal initRestaurantPosDBName As String, ByVal initTransactionPosDBName As String, ByVal initCustomerPosDBName As String, ByVal initEmployeePosDBName As String,
                                   ByVal initGiftCardPosDBName As String, ByVal initRewardPosDBName As String, ByVal initLogPosDBName As String, ByVal initInventoryPosDBName As String, ByVal initWebOrderPosDBName As String, ByVal initMasterDBName As String)

        localRestaurantPosDBName = initRestaurantPosDBName
        localTransactionPosDBName = initTransactionPosDBName
        localCustomerPosDBName = initCustomerPosDBName
        localEmployeePosDBName = initEmployeePosDBName
        localGiftCardPosDBName = initGiftCardPosDBName
        localRewardPosDBName = initRewardPosDBName
        LocalLogPosDBName = initLogPosDBName
        localInventoryPosDBName = initInventoryPosDBName
        localWebOrderPosDBName = initWebOrderPosDBName
        localMasterDBName = initMasterDBName

        ' Each call returns a fresh copy of the same template; an unrecognised provider gives "",
        ' so every connection string then stays empty.
        rstConString = getConnectionStringFormat(DBProvideName)
        trnConString = getConnectionStringFormat(DBProvideName)
        cusConString = getConnectionStringFormat(DBProvideName)
        empConString = getConnectionStringFormat(DBProvideName)
        gftConString = getConnectionStringFormat(DBProvideName)
        rwdConString = getConnectionStringFormat(DBProvideName)
        logConString = getConnectionStringFormat(DBProvideName)
        invConString = getConnectionStringFormat(DBProvideName)
        webOrderConString = getConnectionStringFormat(DBProvideName)
        masterConString = getConnectionStringFormat(DBProvideName)

        ' Server, password and user are substituted before the database name. A value that itself
        ' contains a later token, such as "[dataBaseName]", would be replaced as well. With an empty
        ' heroHomeDir a SQLite path comes out as "restaurantPos.db" with no directory.
        rstConString = rstConString.Replace("[sqlServerName]", sqlServerName).Replace("[sqlServerPassword]", sqlPassword).Replace("[sqlServerUserName]", sqlUserName).Replace("[homePath]", heroHomeDir).Replace("[dataBaseName]", localRestaurantPosDBName)
        trnConString = trnConString.Replace("[sqlServerName]", sqlServerName).Replace("[sqlServerPassword]", sqlPassword).Replace("[sqlServerUserName]", sqlUserName).Replace("[homePath]", heroHomeDir).Replace("[dataBaseName]", localTransactionPosDBName)
        cusConString = cusConString.Replace("[sqlServerName]", sqlServerName).Replace("[sqlServerPassword]", sqlPassword).Replace("[sqlServerUserName]", sqlUserName).Replace("[homePath]", heroHomeDir).Replace("[dataBaseName]", localCustomerPosDBName)
        empConString = empConString.Replace("[sqlServerName]", sqlServerName).Replace("[sqlServerPassword]", sqlPassword).Replace("[sqlServerUserName]", sqlUserName).Replace("[homePath]", heroHomeDir).Replace("[dataBaseName]", localEmployeePosDBName)
        gftConString = gftConString.Replace("[sqlServerName]", sqlServerName).Replace("[sqlServerPassword]", sqlPassword).Replace("[sqlServerUserName]", sqlUserName).Replace("[homePath]", heroHomeDir).Replace("[dataBaseName]", localGiftCardPosDBName)
        rwdConString = rwdConString.Replace("[sqlServerName]", sqlServerName).Replace("[sqlServerPassword]", sqlPassword).Replace("[sqlServerUserName]", sqlUserName).Replace("[homePath]", heroHomeDir).Replace("[dataBaseName]", localRewardPosDBName)
        logConString = logConString.Replace("[sqlServerName]", sqlServerName).Replace("[sqlServerPassword]", sqlPassword).Replace("[sqlServerUserName]", sqlUserName).Replace("[homePath]", heroHomeDir).Replace("[dataBaseName]", LocalLogPosDBName)
        invConString = invConString.Replace("[sqlServerName]", sqlServerName).Replace("[sqlServerPassword]", sqlPassword).Replace("[sqlServerUserName]", sqlUserName).Replace("[homePath]", heroHomeDir).Replace("[dataBaseName]", localInventoryPosDBName)
        webOrderConString = webOrderConString.Replace("[sqlServerName]", sqlServerName).Replace("[sqlServerPassword]", sqlPassword).Replace("[sqlServerUserName]", sqlUserName).Replace("[homePath]", heroHomeDir).Replace("[dataBaseName]", localWebOrderPosDBName)
        masterConString = masterConString.Replace("[sqlServerName]", sqlServerName).Replace("[sqlServerPassword]", sqlPassword).Replace("[sqlServerUserName]", sqlUserName).Replace("[homePath]", heroHomeDir).Replace("[dataBaseName]", localMasterDBName)
        ' The terminal string has a fixed database name and is rebuilt on each call, so the table
        ' methods follow any credentials set before the latest call.
        terminalConString = getConnectionStringFormat(DBProvideName).Replace("[sqlServerName]", sqlServerName).Replace("[sqlServerPassword]", sqlPassword).Replace("[sqlServerUserName]", sqlUserName).Replace("[homePath]", heroHomeDir).Replace("[dataBaseName]", "terminalPos")


    End Sub

    ''' <summary>
    ''' System.Data.SqlClient and System.Data.SQLite (Mono.Data.Sqlite) yield a factory; every other
    ''' provider name returns Nothing.
    ''' Errors are swallowed and also return Nothing.
    ''' </summary>
    Function DbProviderFactoriesGetFactory(ByVal initProviderName As String) As System.Data.Common.DbProviderFactory
        ' Nothing is the result unless a branch below sets a factory; the MySQL, ODBC and OLE DB
        ' branches leave it Nothing.
        DbProviderFactoriesGetFactory = Nothing
        Try
            ' Matching uses Contains, so a longer name that includes one of these strings selects
            ' the same branch.
            If initProviderName.Contains("System.Data.SqlClient") Then
                DbProviderFactoriesGetFactory = System.Data.SqlClient.SqlClientFactory.Instance
            ElseIf initProviderName.Contains("MySql.Data.MySqlClient") Then
            ElseIf initProviderName.Contains("System.Data.SQLite") Then
                DbProviderFactoriesGetFactory = Mono.Data.Sqlite.SqliteFactory.Instance
                ' A SQLite store keeps its database files in the folder given as the server address.
                heroHomeDir = sqlServerName
            ElseIf initProviderName.Contains("System.Data.Odbc") Then
            ElseIf initProviderName.Contains("System.Data.OleDb") Then
            Else
                DBNameIdentifierPrefix = ""
                DBNameIdentifierPostfix = ""
            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' SQL Server's functions that the SQL calls, registered with SQLite (Mono.Data.Sqlite finds
    ''' them by their attribute): getdate(), charindex(find, text) (1-based, 0 when absent),
    ''' datediff(n|minute, start, end) (the minute boundaries crossed; the datepart comes as text) and
    ''' stuff(text, start, length, new) (the length characters from start, 1-based, replaced by new).
    ''' </summary>
    <Mono.Data.Sqlite.SqliteFunction(Name:="getdate", Arguments:=0, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
    Private Class sqliteGetDate
        Inherits Mono.Data.Sqlite.SqliteFunction
        ''' <summary>
        ''' Date.Now gives the local clock time of the machine running the query.
        ''' </summary>
        Public Overrides Function Invoke(args() As Object) As Object
            Return Date.Now
        End Function
    End Class

    <Mono.Data.Sqlite.SqliteFunction(Name:="charindex", Arguments:=2, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
    Private Class sqliteCharIndex
        Inherits Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            ' InStr takes the text first and the search second, the reverse of charindex. So
            ' charindex('b', 'abc') becomes InStr("abc", "b") = 2, and a string that is not found
            ' gives 0.
            Return InStr(args(1).ToString, args(0).ToString)
        End Function
    End Class

    <Mono.Data.Sqlite.SqliteFunction(Name:="datediff", Arguments:=3, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
    Private Class sqliteDateDiff
        Inherits Mono.Data.Sqlite.SqliteFunction
        ''' <summary>
        ''' args(0), the datepart text, is not read, so every call counts minutes whatever unit is
        ''' named.
        ''' </summary>
        Public Overrides Function Invoke(args() As Object) As Object
            ' Both times are cut down to whole minutes before subtracting, so 10:59:50 to 11:00:10
            ' gives 1 although only 20 seconds pass, and 11:00:00 to 11:00:59 gives 0. An end
            ' before the start gives a negative count.
            Return CDate(args(2)).Ticks \ TimeSpan.TicksPerMinute - CDate(args(1)).Ticks \ TimeSpan.TicksPerMinute
        End Function
    End Class

    <Mono.Data.Sqlite.SqliteFunction(Name:="stuff", Arguments:=4, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
    Private Class sqliteStuff
        Inherits Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            ' Remove and then Insert act at the same zero-based index. stuff('abcdef', 2, 3, 'XY')
            ' removes "bcd" from index 1 to leave "aef", then inserts "XY" there for "aXYef". A
            ' start or length past the end of the text throws.
            Return args(0).ToString.Remove(args(1) - 1, args(2)).Insert(args(1) - 1, args(3).ToString)
        End Function
    End Class

    ''' <summary>
    ''' Returns its argument unchanged; no prefix or quoting is added.
    ''' </summary>
    Function getDBQualifyName(ByVal iniString As String) As String
        getDBQualifyName = iniString
    End Function
    ''' <summary>
    ''' Parameters must be added in the same order as the "?" placeholders in the SQL, because for
    ''' SqlClient qualifyParameterDBCommand swaps each "?" for the next parameter's name in that
    ''' order. initDataType is an Object turned into a DbType on assignment, so callers pass DbType
    ''' members.
    ''' </summary>
    Sub cmdParameterAdd(ByVal initParameterName As String, ByVal initDataType As Object, ByVal initValue As Object, ByRef initcmd As DbCommand)
        Dim newProviderParameter As DbParameter
        newProviderParameter = initcmd.CreateParameter()
        newProviderParameter.DbType = initDataType
        newProviderParameter.ParameterName = initParameterName
        newProviderParameter.Value = initValue

        initcmd.Parameters.Add(newProviderParameter)
    End Sub

    ''' <summary>
    ''' Adapts a command written with "?" placeholders and SQL Server syntax to the selected
    ''' provider. SqlClient gets named parameters. MySQL and SQLite get booleans as 0/1. Year-1
    ''' dates are adjusted. MySQL and SQLite also get TOP turned into LIMIT and isnull turned into
    ''' ifnull; SQLite also loses the [dbo]. schema and WITH (NOLOCK), reaches another database's
    ''' table through the store folder's file attached under its name, and gets datediff's datepart
    ''' as text.
    ''' </summary>
    Sub qualifyParameterDBCommand(ByRef initCmd As DbCommand)
        Dim nothingDateTime As Object
        Dim curDate As Date
        Dim listIndex As Int32
        nothingDateTime = Date.MinValue
        ' Any exception stops the rewriting at the point it happened and is swallowed, so the
        ' command then runs in a partly adapted form.
        Try
            ' Exact comparison: a provider name that only contains "System.Data.SQLite" skips
            ' these rewrites, even though the factory and template were chosen for SQLite.
            If DBProvideName = "System.Data.SQLite" Then
                ' SQLite takes no table hints and no schema "[dbo].": "WITH (NOLOCK)" is dropped, and
                ' "[restaurantPos].[dbo].[menuDish]" becomes "[menuDish]" on a connection to
                ' restaurantPos and "[restaurantPos].[menuDish]" on another, to which the store
                ' folder's restaurantPos.db is attached under that name unless it already is.
                Dim tempOwnDB As String = initCmd.Connection.DataSource
                Dim tempOtherDBs As New List(Of String)
                initCmd.CommandText = RegularExpressions.Regex.Replace(initCmd.CommandText, "(\[?(\w+)\]?\.)?\[?\bdbo\]?\.|with\s*\(\s*nolock\s*\)",
                    Function(m)
                        ' The WITH (NOLOCK) alternative has no group 2, so it falls into this
                        ' branch and is removed. A bare "[dbo]." prefix, or one naming the
                        ' connection's own database, is removed the same way.
                        If Not m.Groups(2).Success OrElse m.Groups(2).Value.Equals(tempOwnDB, StringComparison.OrdinalIgnoreCase) Then Return ""
                        tempOtherDBs.Add(m.Groups(2).Value)
                        Return "[" & m.Groups(2).Value & "]."
                    End Function, RegularExpressions.RegexOptions.IgnoreCase)
                ' Distinct keeps one ATTACH check per database even when a command names it
                ' several times; case is ignored to match the comparison above.
                For Each tempDB In tempOtherDBs.Distinct(StringComparer.OrdinalIgnoreCase)
                    Using tempAttachCmd As DbCommand = initCmd.Connection.CreateCommand()
                        ' The helper command joins the caller's transaction, if any, so it runs in
                        ' the same state as the command it prepares.
                        tempAttachCmd.Transaction = initCmd.Transaction
                        ' Counts attached schemas with this name, so a database attached by an
                        ' earlier command on the same connection is not attached twice.
                        tempAttachCmd.CommandText = "SELECT count(*) FROM pragma_database_list WHERE name = ?"
                        cmdParameterAdd("@name", DbType.String, tempDB, tempAttachCmd)
                        ' The count comes back as an Object and is compared with 0 by late
                        ' binding.
                        If tempAttachCmd.ExecuteScalar() = 0 Then
                            tempAttachCmd.CommandText = "ATTACH DATABASE ? AS ?"
                            ' The same command object is reused for the ATTACH, so the name
                            ' parameter from the check is cleared first and both values are added
                            ' again in the order of the two placeholders.
                            tempAttachCmd.Parameters.Clear()
                            ' The file path is the store folder plus the name and ".db". With
                            ' heroHomeDir "D:\store\" and restaurantPos it is
                            ' "D:\store\restaurantPos.db", the same path the template gives that
                            ' database's own connection.
                            cmdParameterAdd("@file", DbType.String, heroHomeDir & tempDB & ".db", tempAttachCmd)
                            cmdParameterAdd("@name", DbType.String, tempDB, tempAttachCmd)
                            tempAttachCmd.ExecuteNonQuery()
                        End If
                    End Using
                Next
                ' A datepart word such as datediff(n, ...) goes to the registered datediff as text.
                initCmd.CommandText = RegularExpressions.Regex.Replace(initCmd.CommandText, "(datediff\s*\(\s*)(\w+)", "$1'$2'", RegularExpressions.RegexOptions.IgnoreCase)
            End If
            ' Runs over the parameters in the order they were added, which is why placeholder
            ' order and cmdParameterAdd order must agree.
            For i = 0 To initCmd.Parameters.Count - 1
                If DBProvideName = "System.Data.SqlClient" Then
                    ' Each pass replaces the first remaining "?", so "WHERE ID = ?" with parameter
                    ' @ID becomes "WHERE ID = @ID". A "?" inside a string literal is counted too,
                    ' and placeholders beyond the parameter count stay as "?".
                    listIndex = initCmd.CommandText.IndexOf("?")
                    If listIndex <> -1 Then
                        initCmd.CommandText = initCmd.CommandText.Remove(listIndex, 1).Insert(listIndex, initCmd.Parameters(i).ParameterName)
                    End If
                ElseIf DBProvideName = "MySql.Data.MySqlClient" Or DBProvideName = "System.Data.SQLite" Then
                    ''to force convert datatype
                    If initCmd.Parameters(i).DbType = DbType.Boolean OrElse TypeOf initCmd.Parameters(i).Value Is Boolean Then
                        ' MySQL and SQLite receive booleans as Int16 1 or 0, also a Boolean value
                        ' given as String, which SQL Server compares with a bit column as 1 or 0.
                        initCmd.Parameters(i).DbType = DbType.Int16
                        ' CBool reads a Boolean or its text ("True"); a DBNull value throws here,
                        ' and the catch then ends all further rewriting.
                        If CBool(initCmd.Parameters(i).Value) Then
                            initCmd.Parameters(i).Value = 1
                        Else
                            initCmd.Parameters(i).Value = 0
                        End If
                    End If
                End If


                If initCmd.Parameters(i).DbType = DbType.DateTime Then
                    If initCmd.Parameters(i).Value Is nothingDateTime Then
                        initCmd.Parameters(i).Value = posCommonApi.CDateNothing()
                    ElseIf initCmd.Parameters(i).Value.ToString.Contains("0001") Then
                        curDate = initCmd.Parameters(i).Value
                        initCmd.Parameters(i).Value = CDate(posCommonApi.FormatDateTime(posCommonApi.CDateNothing(), posCommonApi.DateFormat.ShortDate) + " " + posCommonApi.FormatDateTime(curDate, posCommonApi.DateFormat.ShortTime))
                    End If
                End If
            Next

            ' The test ignores case. Only the first "top " in the text is handled, and a command
            ' without "select top" skips this block.
            If initCmd.CommandText.ToLower.Contains("select top") Then
                If DBProvideName = "MySql.Data.MySqlClient" Or DBProvideName = "System.Data.SQLite" Then
                    ' A lower-cased copy is used only to locate the text; the command keeps its
                    ' original case.
                    Dim curStr As String = initCmd.CommandText
                    Dim lowerStr As String = curStr.ToLower
                    Dim indexStart, indexEnd As Integer
                    ' Worked case: in "select top 5 name from t", "top " is at 7, so indexStart is
                    ' 11 and the next space is at 12. replaceStr is then the five characters "top
                    ' 5", which are removed, and " Limit 5" is appended, giving "select  name from
                    ' t Limit 5".
                    indexStart = lowerStr.IndexOf("top ") + 4
                    ' If no space follows the count, IndexOf gives -1, Substring then throws, and
                    ' the catch leaves the command as it stood at that point.
                    indexEnd = lowerStr.IndexOf(" ", indexStart)

                    Dim replaceStr As String = curStr.Substring(indexStart - 4, indexEnd - indexStart + 4)
                    ' String.Replace removes every occurrence of that text, not only the one
                    ' found; the LIMIT clause is placed at the very end of the command.
                    curStr = curStr.Replace(replaceStr, "")

                    replaceStr = "Limit " & lowerStr.Substring(indexStart, indexEnd - indexStart)
                    initCmd.CommandText = curStr & " " & replaceStr
                End If
            End If

            If DBProvideName = "MySql.Data.MySqlClient" Or DBProvideName = "System.Data.SQLite" Then
                ' The test and the replace are case-sensitive, so only lower-case "isnull"
                ' changes. Every occurrence changes, including one inside a longer word.
                If initCmd.CommandText.Contains("isnull") Then
                    initCmd.CommandText = initCmd.CommandText.Replace("isnull", "ifnull")
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub displayError(ByVal errorException As Exception, ByVal initErrorType As defineVariable.errorType, Optional ByVal isShowWindowsMsg As Boolean = True,
                             Optional ByVal initMsg As String = "",
                             Optional ByVal isAddErrorLog As Boolean = True)
        Dim msg As String = errorException.ToString
    End Sub


    ''' <summary>
    ''' Insert-or-update keyed on vID: an existing row is updated, otherwise one is inserted. The
    ''' check and the write each open their own connection and run one after the other, and a failed
    ''' check returns False, so the insert is then tried.
    ''' </summary>
    Public Function saveStoreTerminalSetting(initTerminalInfo As terminalInfo) As Boolean
        If isStoreTerminalSettingExist(initTerminalInfo.vID) = True Then
            If updateStoreTerminalSetting(initTerminalInfo) = True Then
                Return True
            End If
        Else
            If addStoreTerminalSetting(initTerminalInfo) = True Then
                Return True
            End If
        End If
        Return False
    End Function

    Public Function updateStoreTerminalSetting(initTerminalInfo As terminalInfo, Optional ByVal isOnlyPassword As Boolean = False) As Boolean
        Dim sql As New StringBuilder
        Dim dbConnection As DbConnection = DBfactory.CreateConnection
        dbConnection.ConnectionString = terminalConString
        Dim dbCommand As DbCommand = dbConnection.CreateCommand
        dbCommand.CommandType = CommandType.Text
        dbCommand.Connection = dbConnection

        sql.Append("UPDATE [terminal]")
        sql.Append(" SET [callerID1Port] =? ,[callerID2Port] = ? ,[callerID1CMD] =?")
        sql.Append(",[callerID2CMD] = ?,[enableMapPoint] = ? ,[terminalNo] = ? ,[customerConString] = ?")
        sql.Append(",[employeeConString] = ? ,[restaurantConString] = ? ,[transactionconString] =?")
        sql.Append(",[sqlUserName] = ? ,[sqlPassword] = ? ,[sqlServerName] = ?")
        sql.Append(",[receiptPrinterLang] = ?,[packingPrinterLang] = ?,[receiptShrinkX] = ?,[packingSrhinkX] = ?, [whoCallerIDPort] = ?")
        sql.Append(",[defaultMaskLang] = ?,letter1 = ?,letter2 = ?,letter3 = ?,letter4 = ?,letter5 = ?,letter6 = ?,letter7 = ?,letter8 = ?")
        sql.Append(",[packingPrinterName] = ?,[receiptPrinterName] = ?,runnerPrinterName = ?,runnerPrinterLang =?,runnerPrinterShrinkX =?,notAllowToPay = ?,backOffice = ? ")
        sql.Append(",[DBVersion] = ? , [xmlSetting] = ? , [autoBumpNMinutes] = ? ")
        sql.Append(" WHERE [ID] = ? ")

        With initTerminalInfo
            cmdParameterAdd("@callerID1Port", DbType.String, .vIntCallerIDPort1, dbCommand)
            cmdParameterAdd("@callerID2Port", DbType.String, .vIntCallerIDPort2, dbCommand)
            cmdParameterAdd("@callerID1CMD", DbType.String, .vStrCallerIDPort1CMD, dbCommand)
            cmdParameterAdd("@callerID2CMD", DbType.String, .vStrCallerIDPort2CMD, dbCommand)
            ' Booleans like this one become 0 or 1 for MySQL and SQLite in
            ' qualifyParameterDBCommand.
            cmdParameterAdd("@enableMapPoint", DbType.Boolean, .vEnableMappoint, dbCommand)
            cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, dbCommand)
            cmdParameterAdd("@customerConString", DbType.String, .vCustomerConString, dbCommand)
            cmdParameterAdd("@employeeConString", DbType.String, .vEmployeeConString, dbCommand)
            cmdParameterAdd("@restaurantConString", DbType.String, .vRestaurnatConString, dbCommand)
            cmdParameterAdd("@transactionconString", DbType.String, .vTransactionConString, dbCommand)
            cmdParameterAdd("@sqlUserName", DbType.String, .vSqlUserName, dbCommand)
            cmdParameterAdd("@sqlPassword", DbType.String, .vSqlPassword, dbCommand)
            cmdParameterAdd("@sqlServerName", DbType.String, .vSqlServerName, dbCommand)
            cmdParameterAdd("@receiptPrinterLang", DbType.Int32, .vReceiptPrinterLang, dbCommand)
            cmdParameterAdd("@packingPrinterLang", DbType.Int32, .vPackingPrinterLang, dbCommand)
            cmdParameterAdd("@receiptShrinkX", DbType.Int32, .vReceiptPrinterShrinkX, dbCommand)
            cmdParameterAdd("@packingSrhinkX", DbType.Int32, .vPackingPrinterShrinkX, dbCommand)
            cmdParameterAdd("@whoCallerIDPort", DbType.String, .vIntWhoCallerIDPort, dbCommand)
            cmdParameterAdd("@defaultMaskLang", DbType.Int32, .vdefaultMaskLang, dbCommand)
            cmdParameterAdd("@letter1", DbType.String, .vLetter1, dbCommand)
            cmdParameterAdd("@letter2", DbType.String, .vLetter2, dbCommand)
            cmdParameterAdd("@letter3", DbType.String, .vLetter3, dbCommand)
            cmdParameterAdd("@letter4", DbType.String, .vLetter4, dbCommand)
            cmdParameterAdd("@letter5", DbType.String, .vLetter5, dbCommand)
            cmdParameterAdd("@letter6", DbType.String, .vLetter6, dbCommand)
            cmdParameterAdd("@letter7", DbType.String, .vLetter7, dbCommand)
            cmdParameterAdd("@letter8", DbType.String, .vLetter8, dbCommand)
            cmdParameterAdd("@packingPrinterName", DbType.String, .vPackingPrinterName, dbCommand)
            cmdParameterAdd("@receiptPrinterName", DbType.String, .vReceiptPrinterName, dbCommand)
            cmdParameterAdd("@runnerPrinterName", DbType.String, .vRunnerPrinterName, dbCommand)
            cmdParameterAdd("@runnerPrinterLang", DbType.Int32, .vRunnerPrinterLang, dbCommand)
            cmdParameterAdd("@runnerPrinterShrinkX", DbType.Int32, .vRunnerPrinterShrinkX, dbCommand)
            cmdParameterAdd("@notAllowToPay", DbType.Boolean, .vNotAllowToPay, dbCommand)
            cmdParameterAdd("@backOffice", DbType.String, .vBackOffice, dbCommand)
            cmdParameterAdd("@DBVersion", DbType.String, .vDBVersion, dbCommand)
            cmdParameterAdd("@xmlSetting", DbType.String, .vXmlSetting, dbCommand)
            cmdParameterAdd("@autoBumpNMinutes", DbType.Double, .vAutoBumpAfterNMinutes, dbCommand)
            cmdParameterAdd("@ID", DbType.Int32, .vID, dbCommand)
        End With
        dbCommand.CommandText = sql.ToString
        ' The connection was just created, so it starts Closed, and the saved state makes Finally
        ' close it again whatever happens in between.
        Dim initState As ConnectionState = dbConnection.State
        Try
            If dbConnection.State = ConnectionState.Closed Then dbConnection.Open()
            ' Runs after the SQL text and parameters are set and the connection is open. The
            ' SqlClient rewrite needs the parameters, and the SQLite rewrite reads the connection
            ' and may run ATTACH on it.
            qualifyParameterDBCommand(dbCommand)
            ' Success means exactly one row changed; no row with that ID gives 0 and so False.
            If dbCommand.ExecuteNonQuery = 1 Then updateStoreTerminalSetting = True Else updateStoreTerminalSetting = False
        Catch ex As Exception
            updateStoreTerminalSetting = False
            ' The error goes to displayError, and the caller gets only False.
            displayError(ex, defineVariable.errorType.sql)
        Finally
            If initState = ConnectionState.Closed Then dbConnection.Close()
        End Try
    End Function

    Public Function addStoreTerminalSetting(initTerminalInfo As terminalInfo) As Boolean
        Dim sql As New StringBuilder
        Dim dbConnection As DbConnection = DBfactory.CreateConnection
        dbConnection.ConnectionString = terminalConString
        Dim dbCommand As DbCommand = dbConnection.CreateCommand
        dbCommand.CommandType = CommandType.Text
        dbCommand.Connection = dbConnection

        sql.Append("INSERT INTO [terminal]")
        sql.Append(" ([ID],[callerID1Port],[callerID2Port],[callerID1CMD]")
        sql.Append(",[callerID2CMD],[enableMapPoint],[terminalNo]")
        sql.Append(",[customerConString],[employeeConString] ,[restaurantConString]")
        sql.Append(",[transactionconString],[sqlUserName],[sqlPassword],[sqlServerName],[receiptPrinterLang],[packingPrinterLang],[receiptShrinkX],[packingSrhinkX],[whoCallerIDPort]")
        sql.Append(",[defaultMaskLang],letter1,letter2,letter3,letter4,letter5,letter6,letter7,letter8,packingPrinterName,receiptPrinterName,runnerPrinterName,runnerPrinterLang,runnerPrinterShrinkX,notAllowToPay,backOffice,DBVersion,xmlSetting,autoBumpNMinutes)")
        sql.Append("  VALUES(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")
        With initTerminalInfo
            cmdParameterAdd("@ID", DbType.Int32, .vID, dbCommand)
            cmdParameterAdd("@callerID1Port", DbType.String, .vIntCallerIDPort1, dbCommand)
            cmdParameterAdd("@callerID2Port", DbType.String, .vIntCallerIDPort2, dbCommand)
            cmdParameterAdd("@callerID1CMD", DbType.String, .vStrCallerIDPort1CMD, dbCommand)
            cmdParameterAdd("@callerID2CMD", DbType.String, .vStrCallerIDPort2CMD, dbCommand)
            cmdParameterAdd("@enableMapPoint", DbType.Boolean, .vEnableMappoint, dbCommand)
            cmdParameterAdd("@terminalNo", DbType.Int32, .vTerminalNo, dbCommand)
            cmdParameterAdd("@customerConString", DbType.String, .vCustomerConString, dbCommand)
            cmdParameterAdd("@employeeConString", DbType.String, .vEmployeeConString, dbCommand)
            cmdParameterAdd("@restaurantConString", DbType.String, .vRestaurnatConString, dbCommand)
            cmdParameterAdd("@transactionconString", DbType.String, .vTransactionConString, dbCommand)
            cmdParameterAdd("@sqlUserName", DbType.String, .vSqlUserName, dbCommand)
            cmdParameterAdd("@sqlPassword", DbType.String, .vSqlPassword, dbCommand)
            cmdParameterAdd("@sqlServerName", DbType.String, .vSqlServerName, dbCommand)
            cmdParameterAdd("@receiptPrinterLang", DbType.Int32, .vReceiptPrinterLang, dbCommand)
            cmdParameterAdd("@packingPrinterLang", DbType.Int32, .vPackingPrinterLang, dbCommand)
            cmdParameterAdd("@receiptShrinkX", DbType.Int32, .vReceiptPrinterShrinkX, dbCommand)
            cmdParameterAdd("@packingSrhinkX", DbType.Int32, .vPackingPrinterShrinkX, dbCommand)
            cmdParameterAdd("@whoCallerIDPort", DbType.String, .vIntWhoCallerIDPort, dbCommand)
            cmdParameterAdd("@defaultMaskLang", DbType.Int32, .vdefaultMaskLang, dbCommand)
            cmdParameterAdd("@letter1", DbType.String, .vLetter1, dbCommand)
            cmdParameterAdd("@letter2", DbType.String, .vLetter2, dbCommand)
            cmdParameterAdd("@letter3", DbType.String, .vLetter3, dbCommand)
            cmdParameterAdd("@letter4", DbType.String, .vLetter4, dbCommand)
            cmdParameterAdd("@letter5", DbType.String, .vLetter5, dbCommand)
            cmdParameterAdd("@letter6", DbType.String, .vLetter6, dbCommand)
            cmdParameterAdd("@letter7", DbType.String, .vLetter7, dbCommand)
            cmdParameterAdd("@letter8", DbType.String, .vLetter8, dbCommand)
            cmdParameterAdd("@packingPrinterName", DbType.String, .vPackingPrinterName, dbCommand)
            cmdParameterAdd("@receiptPrinterName", DbType.String, .vReceiptPrinterName, dbCommand)
            cmdParameterAdd("@runnerPrinterName", DbType.String, .vRunnerPrinterName, dbCommand)
            cmdParameterAdd("@runnerPrinterLang", DbType.Int32, .vRunnerPrinterLang, dbCommand)
            cmdParameterAdd("@runnerPrinterShrinkX", DbType.Int32, .vRunnerPrinterShrinkX, dbCommand)
            cmdParameterAdd("@notAllowToPay", DbType.Boolean, .vNotAllowToPay, dbCommand)
            cmdParameterAdd("@backOffice", DbType.String, .vBackOffice, dbCommand)
            cmdParameterAdd("@DBVersion", DbType.String, .vDBVersion, dbCommand)
            cmdParameterAdd("@xmlSetting", DbType.String, .vXmlSetting, dbCommand)
            cmdParameterAdd("@autoBumpNMinutes", DbType.Double, .vAutoBumpAfterNMinutes, dbCommand)
        End With
        dbCommand.CommandText = sql.ToString
        Dim initState As ConnectionState = dbConnection.State
        Try
            If dbConnection.State = ConnectionState.Closed Then dbConnection.Open()
            qualifyParameterDBCommand(dbCommand)
            ' A duplicate ID or any other rejected insert throws, which the catch turns into
            ' False.
            If dbCommand.ExecuteNonQuery = 1 Then addStoreTerminalSetting = True Else addStoreTerminalSetting = False
        Catch ex As Exception
            addStoreTerminalSetting = False
            displayError(ex, defineVariable.errorType.sql)
        Finally
            If initState = ConnectionState.Closed Then dbConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Picks a template with the same Contains tests as DbProviderFactoriesGetFactory, and
    ''' setConnectionString fills the bracketed tokens later. The MySQL branch uses the template
    ''' held in sqlLiteConStr, and an unrecognised name returns "".
    ''' </summary>
    Function getConnectionStringFormat(ByVal initProviderName As String) As String
        Dim ret As String = ""
        Dim sqlLiteConStr As String = "Server=[sqlServerName];Database=[dataBaseName];Uid=[sqlServerUserName];Pwd=[sqlServerPassword];"
        Dim sqlServerConStr As String = "Data Source=[sqlServerName];Persist Security Info=True;Password=[sqlServerPassword];User ID=[sqlServerUserName];Initial Catalog=[dataBaseName]"
        Dim ODBCConStr As String = "Driver={SQL Server};Server=[sqlServerName];Database=[dataBaseName];Uid=[sqlServerUserName];Pwd=[sqlServerPassword];"
        ' Only this SQLite template uses [homePath]; the others put [sqlServerName] in their
        ' server field.
        Dim slqliteConStr As String = "Data Source=[homePath][dataBaseName].db;Version=3;UseUTF16Encoding=True;"
        Dim oleDBConStr As String = "Provider=SQLOLEDB.1;Data Source=[sqlServerName];Persist Security Info=True;Password=[sqlServerPassword];User ID=[sqlServerUserName];Initial Catalog=[dataBaseName]"
        If initProviderName.Contains("System.Data.SqlClient") Then
            ret = sqlServerConStr
        ElseIf initProviderName.Contains("MySql.Data.MySqlClient") Then
            ret = sqlLiteConStr
        ElseIf initProviderName.Contains("System.Data.SQLite") Then
            ret = slqliteConStr
        ElseIf initProviderName.Contains("System.Data.Odbc") Then
            ret = ODBCConStr
        ElseIf initProviderName.Contains("System.Data.OleDb") Then
            ret = oleDBConStr
        End If
        getConnectionStringFormat = ret
    End Function

    ''' <summary>
    ''' Returns True when the SELECT reads at least one row and False otherwise, including on any
    ''' error, which saveStoreTerminalSetting then treats as a missing row.
    ''' </summary>
    Public Function isStoreTerminalSettingExist(initID As Int32) As Boolean
        Dim sql As New StringBuilder
        Dim dbConnection As DbConnection = DBfactory.CreateConnection
        dbConnection.ConnectionString = terminalConString
        Dim dbCommand As DbCommand = dbConnection.CreateCommand
        dbCommand.CommandType = CommandType.Text
        dbCommand.Connection = dbConnection
        Dim oStoreInfo As New storeInfo
        sql.Append("SELECT [ID] FROM [terminal] Where ID = ?")

        ' The Int32 ID is passed with DbType String.
        cmdParameterAdd("@ID", DbType.[String], initID, dbCommand)

        dbCommand.CommandText = sql.ToString
        Dim initState As ConnectionState = dbConnection.State
        Try
            If dbConnection.State = ConnectionState.Closed Then dbConnection.Open()
            qualifyParameterDBCommand(dbCommand)
            Dim datareader As DbDataReader = dbCommand.ExecuteReader(CommandBehavior.Default)
            ' The function value keeps its default False unless a row is read, and each further
            ' row just sets True again.
            While datareader.Read
                isStoreTerminalSettingExist = True
            End While
            datareader.Close()
        Catch ex As Exception
            isStoreTerminalSettingExist = False
            displayError(ex, defineVariable.errorType.sql)
        Finally
            If initState = ConnectionState.Closed Then dbConnection.Close()
        End Try
    End Function
#End Region

End Class

' Copies store configuration tables between databases and reads and writes store rows and
' item-image rows through DbConnection and DbCommand objects made by DBfactory. Each method builds
' its own connection and command and records the connection state before opening. It opens the
' connection if it is closed, runs its SQL, and in Finally closes the connection only if it
' started closed. Queries use ? markers filled by cmdParameterAdd in marker order, and
' qualifyParameterDBCommand is applied to each command before it executes. Errors raised inside
' the Try go to displayError and become a fallback return value rather than being rethrown.
Imports System.Text
Partial Public Class dbService

#Region "cahpter 5"

    ''' <summary>
    ''' Runs five INSERT ... SELECT * statements in one transaction on the backup connection,
    ''' reading each source table through
    ''' OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) and initCurrentDataBase.
    ''' Returns True when every insert ran, and False after a rollback. initErrorMsg is ByRef, and
    ''' any exception text is appended to whatever the caller passed in.
    ''' </summary>
    Public Function copyStoreSettingBetweenSqlServerToAcess(ByVal initCurrentSqlConStringForOpenDataSource As String, ByVal initCurrentDataBase As String, ByVal initBackUpSqlConString As String, ByVal initBackupSqlDataBase As String, Optional ByRef initErrorMsg As String = "", Optional ByVal initFilePath As String = "") As Boolean
        Dim iMyDBConnection As System.Data.Common.DbConnection
        Dim iMyDBCommand As System.Data.Common.DbCommand
        Dim iMyDBTransaction As System.Data.Common.DbTransaction
        ' Starts False and is set True only in the Catch block, so the return value depends on
        ' whether an exception occurred.
        Dim isRollBack As Boolean
        Dim vSB As New StringBuilder

        iMyDBConnection = DBfactory.CreateConnection
        ' The connection goes to the backup side, so the inserts run there and the current
        ' database is reached remotely through the OpenDataSourceForMSSQL text.
        iMyDBConnection.ConnectionString = initBackUpSqlConString

        iMyDBCommand = iMyDBConnection.CreateCommand
        iMyDBCommand.Connection = iMyDBConnection
        iMyDBCommand.CommandType = CommandType.Text
        ' Each statement gets 60 seconds, so a large table copy that runs longer raises an
        ' exception and rolls back the whole batch.
        iMyDBCommand.CommandTimeout = 60

        ' The state is captured before Open so that Finally can put the connection back as it was
        ' found.
        Dim tmpCurrentCommandConState = iMyDBConnection.State

        If iMyDBConnection.State = ConnectionState.Closed Then
            iMyDBConnection.Open()
        End If
        ' Open and BeginTransaction run before the Try, so a failure to connect or to start the
        ' transaction goes to the caller instead of returning False.
        iMyDBTransaction = iMyDBConnection.BeginTransaction
        iMyDBCommand.Transaction = iMyDBTransaction

        Try

            qualifyParameterDBCommand(iMyDBCommand)

#Region "topic 5"
            qualifyParameterDBCommand(iMyDBCommand)
            qualifyParameterDBCommand(iMyDBCommand)
            qualifyParameterDBCommand(iMyDBCommand)
            qualifyParameterDBCommand(iMyDBCommand)

            vSB = New StringBuilder
            ' None of the copy statements use ? markers, so the command runs with an empty
            ' parameter list.
            iMyDBCommand.Parameters.Clear()

            vSB = New StringBuilder
            ' SELECT * copies columns by position, so source and target tables need the same
            ' column count and order. For example, an extra column on either side makes this
            ' insert fail and rolls back the whole batch.
            vSB.AppendLine("INSERT INTO [tableSection] SELECT * FROM " & _
                           OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[tableSection]")
            iMyDBCommand.CommandText = vSB.ToString
            qualifyParameterDBCommand(iMyDBCommand)
            iMyDBCommand.ExecuteNonQuery()

            vSB = New StringBuilder
            ' Database names are joined into the SQL text as given, without brackets, so each name
            ' must already be valid as an identifier.
            vSB.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[tableLayout] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[tableLayout]")
            iMyDBCommand.CommandText = vSB.ToString
            qualifyParameterDBCommand(iMyDBCommand)
            iMyDBCommand.ExecuteNonQuery()

            vSB = New StringBuilder
            vSB.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[tableGroup] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[tableGroup]")
            iMyDBCommand.CommandText = vSB.ToString
            qualifyParameterDBCommand(iMyDBCommand)
            iMyDBCommand.ExecuteNonQuery()

            vSB = New StringBuilder
            vSB.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[misc] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[misc]")
            iMyDBCommand.CommandText = vSB.ToString
            qualifyParameterDBCommand(iMyDBCommand)
            iMyDBCommand.ExecuteNonQuery()

            vSB = New StringBuilder
            ' storeInfo is the last table copied, so a failure here still undoes the four earlier
            ' inserts in this transaction.
            vSB.AppendLine("INSERT INTO " & initBackupSqlDataBase & ".[dbo].[storeInfo] SELECT * FROM " & OpenDataSourceForMSSQL(initCurrentSqlConStringForOpenDataSource) & "." & initCurrentDataBase & ".[dbo].[storeInfo]")
            iMyDBCommand.CommandText = vSB.ToString
            qualifyParameterDBCommand(iMyDBCommand)
            iMyDBCommand.ExecuteNonQuery()



#End Region

            If isRollBack = True Then
                iMyDBTransaction.Rollback()
            Else
                ' The commit makes all five inserted tables visible together.
                iMyDBTransaction.Commit()
            End If

        Catch ex As Exception
            ' The rollback undoes every insert already made. For example, if the misc insert
            ' fails, the tableSection, tableLayout and tableGroup rows are discarded and the
            ' method returns False.
            isRollBack = True
            iMyDBTransaction.Rollback()
            ' The message is appended, not assigned, so text the caller passed in stays at the
            ' front.
            initErrorMsg &= ex.Message
            displayError(ex, defineVariable.errorType.sql, False, "", True)
        Finally
            If tmpCurrentCommandConState = ConnectionState.Closed Then
                iMyDBConnection.Close()
            End If
        End Try

        ' True means the Catch block never ran.
        Return Not (isRollBack)
    End Function


#End Region

#Region "multi store info"


    ''' <summary>
    ''' Returns every multiStoreInfo row ordered by storeName. By default only rows whose
    ''' isUseStoreForInventory matches True are returned, and passing False drops the filter. On any
    ''' error it returns an empty list, not a partial one.
    ''' </summary>
    Public Function getAllMultiStoreInfo(Optional ByVal initIsUseStoreForInventory As Boolean = True) As List(Of multiStoreInfo)
        Dim vSB As New StringBuilder
        Dim vMyDBReader As System.Data.Common.DbDataReader
        Dim vMyDBConnection As System.Data.Common.DbConnection
        Dim vMyDBCommand As System.Data.Common.DbCommand
        Dim vResult As New List(Of multiStoreInfo)

        Dim tmpItem As New multiStoreInfo
        vMyDBConnection = DBfactory.CreateConnection
        vMyDBConnection.ConnectionString = rstConString
        vMyDBCommand = vMyDBConnection.CreateCommand
        vMyDBCommand.CommandType = CommandType.Text
        vMyDBCommand.Connection = vMyDBConnection
        vSB.Append("SELECT * FROM [multiStoreInfo]")
        ' The WHERE clause and its parameter are added together, so the single ? marker always has
        ' exactly one value.
        If initIsUseStoreForInventory = True Then
            vSB.Append(" where isUseStoreForInventory = ?")
            cmdParameterAdd("@isUseStoreForInventory", DbType.String, True, vMyDBCommand)
        End If
        ' ORDER BY is appended after the optional WHERE, which keeps the SQL valid in both
        ' branches.
        vSB.Append(" order by storeName ASC")

        vMyDBCommand.CommandText = vSB.ToString

        ' The state is captured before Open so that Finally only closes a connection this method
        ' opened.
        Dim tmpCurrentCommandConState = vMyDBConnection.State
        Try


            If vMyDBConnection.State = ConnectionState.Closed Then
                vMyDBConnection.Open()
            End If

            qualifyParameterDBCommand(vMyDBCommand)

            ' The reader is closed explicitly after the loop, because Finally only closes the
            ' connection.
            vMyDBReader = vMyDBCommand.ExecuteReader(CommandBehavior.Default)
            While vMyDBReader.Read
                ' A new object is made for each row, so the list never holds two references to the
                ' same item.
                tmpItem = New multiStoreInfo
                With tmpItem
                    .vStoreID = vMyDBReader.Item("storeID").ToString
                    .vXmlSetting = vMyDBReader.Item("xmlSetting").ToString
                    ' Flags become True when valDB returns anything other than 0 for the column.
                    .vIsOpenToNextDay = (valDB(vMyDBReader.Item("isOpenToNextDay"), 0) <> 0)
                    ' CDate throws on DBNull or unconvertible values. Each date therefore sits in
                    ' its own Try, so a bad date leaves that field at the multiStoreInfo default
                    ' and the row is still kept.
                    Try
                        .vLastUpdatetime = CDate(vMyDBReader.Item("lastUpdatetime"))
                    Catch ex As Exception
                    End Try
                    Try
                        .vStoreOpenTime = CDate(vMyDBReader.Item("storeOpenTime"))
                    Catch ex As Exception
                    End Try
                    Try
                        .vLastStoreInfoUpdateTime = CDate(vMyDBReader.Item("lastStoreInfoUpdateTime"))
                    Catch ex As Exception
                    End Try
                    .vIsUseStoreForInventory = (valDB(vMyDBReader.Item("isUseStoreForInventory"), 0) <> 0)
                    .vPackingName = vMyDBReader.Item("packingName").ToString
                    .vReceiptName = vMyDBReader.Item("receiptName").ToString
                    .vStoreName = vMyDBReader.Item("storeName").ToString
                    .vIsRemotePrint = (valDB(vMyDBReader.Item("isRemotePrint"), 0) <> 0)
                    Try
                        .vAutoGenerateIngredientReportItemTime = CDate(vMyDBReader.Item("autoGenerateIngredientReportItemTime"))
                    Catch ex As Exception

                    End Try
                    .vEmailAddress = vMyDBReader.Item("emailAddress").ToString

                    .vTitle = vMyDBReader.Item("title").ToString
                    .vStoreName = vMyDBReader.Item("storeName").ToString
                    .vAddressNumber = vMyDBReader.Item("addressNumber").ToString
                    .vStreetName = vMyDBReader.Item("streetName").ToString
                    .vAddress1 = vMyDBReader.Item("address1").ToString
                    .vAddress2 = vMyDBReader.Item("address2").ToString
                    .vCity = vMyDBReader.Item("city").ToString
                    .vState = vMyDBReader.Item("state").ToString
                    .vZipCode = vMyDBReader.Item("zipCode").ToString
                    .vPhone1 = vMyDBReader.Item("phone1").ToString
                    .vPhone2 = vMyDBReader.Item("phone2").ToString
                    .vFax1 = vMyDBReader.Item("fax1").ToString
                    .vFax2 = vMyDBReader.Item("fax2").ToString
                    ' openTime and openHours are checked for DBNull instead of wrapped in Try. A
                    ' non-null value that CDate cannot convert therefore reaches the outer Catch
                    ' and empties the whole result.
                    If Not Convert.IsDBNull(vMyDBReader.Item("openTime")) Then .vOpenTime = CDate(vMyDBReader.Item("openTime"))
                    If Not Convert.IsDBNull(vMyDBReader.Item("openHours")) Then .vOpenHours = CDate(vMyDBReader.Item("openHours"))

                    ' These assignments repeat the ones above from the same columns, so the fields
                    ' end up with the same values.
                    .vEmailAddress = vMyDBReader.Item("emailAddress").ToString

                    .vTitle = vMyDBReader.Item("title").ToString
                    .vStoreName = vMyDBReader.Item("storeName").ToString
                    .vAddressNumber = vMyDBReader.Item("addressNumber").ToString
                    .vStreetName = vMyDBReader.Item("streetName").ToString
                    .vAddress1 = vMyDBReader.Item("address1").ToString
                    .vAddress2 = vMyDBReader.Item("address2").ToString
                    .vCity = vMyDBReader.Item("city").ToString
                    .vState = vMyDBReader.Item("state").ToString
                    .vZipCode = vMyDBReader.Item("zipCode").ToString
                    .vPhone1 = vMyDBReader.Item("phone1").ToString
                    .vPhone2 = vMyDBReader.Item("phone2").ToString
                    .vFax1 = vMyDBReader.Item("fax1").ToString
                    .vFax2 = vMyDBReader.Item("fax2").ToString
                    If Not Convert.IsDBNull(vMyDBReader.Item("openTime")) Then .vOpenTime = CDate(vMyDBReader.Item("openTime"))
                    If Not Convert.IsDBNull(vMyDBReader.Item("openHours")) Then .vOpenHours = CDate(vMyDBReader.Item("openHours"))

                    ' The web order times come from tags inside the xmlSetting text read above,
                    ' not from their own columns.
                    Try
                        .vWebOrderOpenTime = CDate(getSingleTagXml(.vXmlSetting, "webOrderOpenTime"))
                    Catch ex As Exception

                    End Try
                    ' All four assignments share one Try. For example, if webOrderCloseTime cannot
                    ' be converted, the next-day flag, the detail text and
                    ' isUseWeorderOpenTimeDetail keep their defaults for that row.
                    Try
                        .vWebOrderCloseTime = CDate(getSingleTagXml(.vXmlSetting, "webOrderCloseTime"))
                        .vWebOrderCloseTimeNextDay = CBool(getSingleTagXml(.vXmlSetting, "webOrderCloseTimeNextDay"))
                        .vWebOrderOpenTimeDetail = getSingleTagXml(.vXmlSetting, "webOrderOpenTimeDetail")
                        .vIsUseWeorderOpenTimeDetail = CBool(getSingleTagXml(.vXmlSetting, "isUseWeorderOpenTimeDetail"))
                    Catch ex As Exception

                    End Try


                End With

                ' A row is added even when some of its optional fields failed to convert.
                vResult.Add(tmpItem)
            End While
            vMyDBReader.Close()
        Catch ex As Exception
            ' Rows read before the error are discarded, so callers get either the full list or an
            ' empty one.
            vResult = New List(Of multiStoreInfo)
            displayError(ex, defineVariable.errorType.none, True, "", True)
        Finally
            If tmpCurrentCommandConState = ConnectionState.Closed Then
                vMyDBConnection.Close()
            End If
        End Try
        Return vResult
    End Function

    ''' <summary>
    ''' Looks up one store by storeID. Each row read replaces vResult, so with duplicate IDs the
    ''' last row returned wins. With no match, or after an error, the result is a new multiStoreInfo
    ''' with default values.
    ''' </summary>
    Public Function getSingleMultiStoreInfo(ByVal initStoreID As String) As multiStoreInfo
        Dim vSB As New StringBuilder
        Dim vMyDBReader As System.Data.Common.DbDataReader
        Dim vMyDBConnection As System.Data.Common.DbConnection
        Dim vMyDBCommand As System.Data.Common.DbCommand
        Dim vResult As New multiStoreInfo

        vMyDBConnection = DBfactory.CreateConnection
        vMyDBConnection.ConnectionString = rstConString
        vMyDBCommand = vMyDBConnection.CreateCommand
        vMyDBCommand.CommandType = CommandType.Text
        vMyDBCommand.Connection = vMyDBConnection
        vSB.Append("SELECT * FROM [multiStoreInfo]")
        vSB.Append(" where storeID = ? ")
        ' The value goes to the only ? marker in the WHERE clause.
        cmdParameterAdd("@storeID", DbType.String, initStoreID, vMyDBCommand)
        vMyDBCommand.CommandText = vSB.ToString

        Dim tmpCurrentCommandConState = vMyDBConnection.State
        Try


            If vMyDBConnection.State = ConnectionState.Closed Then
                vMyDBConnection.Open()
            End If

            qualifyParameterDBCommand(vMyDBCommand)

            vMyDBReader = vMyDBCommand.ExecuteReader(CommandBehavior.Default)
            While vMyDBReader.Read
                ' The object is recreated for each row, so fields from an earlier duplicate row
                ' never carry over into the returned object.
                vResult = New multiStoreInfo
                With vResult
                    .vStoreID = vMyDBReader.Item("storeID").ToString
                    .vXmlSetting = vMyDBReader.Item("xmlSetting").ToString
                    .vIsOpenToNextDay = (valDB(vMyDBReader.Item("isOpenToNextDay"), 0) <> 0)
                    Try
                        .vLastUpdatetime = CDate(vMyDBReader.Item("lastUpdatetime"))
                    Catch ex As Exception
                    End Try
                    Try
                        .vStoreOpenTime = CDate(vMyDBReader.Item("storeOpenTime"))
                    Catch ex As Exception
                    End Try
                    Try
                        .vLastStoreInfoUpdateTime = CDate(vMyDBReader.Item("lastStoreInfoUpdateTime"))
                    Catch ex As Exception
                    End Try
                    .vIsUseStoreForInventory = (valDB(vMyDBReader.Item("isUseStoreForInventory"), 0) <> 0)
                    .vPackingName = vMyDBReader.Item("packingName").ToString
                    .vReceiptName = vMyDBReader.Item("receiptName").ToString
                    .vStoreName = vMyDBReader.Item("storeName").ToString
                    .vIsRemotePrint = (valDB(vMyDBReader.Item("isRemotePrint"), 0) <> 0)
                    ' The same per-field Try pattern as in getAllMultiStoreInfo applies, so a bad
                    ' date only leaves that one field unset.
                    Try
                        .vAutoGenerateIngredientReportItemTime = CDate(vMyDBReader.Item("autoGenerateIngredientReportItemTime"))
                    Catch ex As Exception

                    End Try

                    .vEmailAddress = vMyDBReader.Item("emailAddress").ToString

                    .vTitle = vMyDBReader.Item("title").ToString
                    .vStoreName = vMyDBReader.Item("storeName").ToString
                    .vAddressNumber = vMyDBReader.Item("addressNumber").ToString
                    .vStreetName = vMyDBReader.Item("streetName").ToString
                    .vAddress1 = vMyDBReader.Item("address1").ToString
                    .vAddress2 = vMyDBReader.Item("address2").ToString
                    .vCity = vMyDBReader.Item("city").ToString
                    .vState = vMyDBReader.Item("state").ToString
                    .vZipCode = vMyDBReader.Item("zipCode").ToString
                    .vPhone1 = vMyDBReader.Item("phone1").ToString
                    .vPhone2 = vMyDBReader.Item("phone2").ToString
                    .vFax1 = vMyDBReader.Item("fax1").ToString
                    .vFax2 = vMyDBReader.Item("fax2").ToString
                    ' A non-null openTime that CDate cannot convert ends in the outer Catch, and
                    ' the method then returns a default object.
                    If Not Convert.IsDBNull(vMyDBReader.Item("openTime")) Then .vOpenTime = CDate(vMyDBReader.Item("openTime"))
                    If Not Convert.IsDBNull(vMyDBReader.Item("openHours")) Then .vOpenHours = CDate(vMyDBReader.Item("openHours"))

                    .vEmailAddress = vMyDBReader.Item("emailAddress").ToString

                    .vTitle = vMyDBReader.Item("title").ToString
                    .vStoreName = vMyDBReader.Item("storeName").ToString
                    .vAddressNumber = vMyDBReader.Item("addressNumber").ToString
                    .vStreetName = vMyDBReader.Item("streetName").ToString
                    .vAddress1 = vMyDBReader.Item("address1").ToString
                    .vAddress2 = vMyDBReader.Item("address2").ToString
                    .vCity = vMyDBReader.Item("city").ToString
                    .vState = vMyDBReader.Item("state").ToString
                    .vZipCode = vMyDBReader.Item("zipCode").ToString
                    .vPhone1 = vMyDBReader.Item("phone1").ToString
                    .vPhone2 = vMyDBReader.Item("phone2").ToString
                    .vFax1 = vMyDBReader.Item("fax1").ToString
                    .vFax2 = vMyDBReader.Item("fax2").ToString
                    If Not Convert.IsDBNull(vMyDBReader.Item("openTime")) Then .vOpenTime = CDate(vMyDBReader.Item("openTime"))
                    If Not Convert.IsDBNull(vMyDBReader.Item("openHours")) Then .vOpenHours = CDate(vMyDBReader.Item("openHours"))

                    Try
                        .vWebOrderOpenTime = CDate(getSingleTagXml(.vXmlSetting, "webOrderOpenTime"))
                    Catch ex As Exception

                    End Try

                    ' As in the list version, a failure on the first of these four tags skips the
                    ' remaining three.
                    Try
                        .vWebOrderCloseTime = CDate(getSingleTagXml(.vXmlSetting, "webOrderCloseTime"))
                        .vWebOrderCloseTimeNextDay = CBool(getSingleTagXml(.vXmlSetting, "webOrderCloseTimeNextDay"))
                        .vWebOrderOpenTimeDetail = getSingleTagXml(.vXmlSetting, "webOrderOpenTimeDetail")
                        .vIsUseWeorderOpenTimeDetail = CBool(getSingleTagXml(.vXmlSetting, "isUseWeorderOpenTimeDetail"))
                    Catch ex As Exception

                    End Try

                End With

            End While
            ' The reader is closed here, while the connection is closed in Finally.
            vMyDBReader.Close()
        Catch ex As Exception
            ' Any fields already filled from the row are thrown away, and callers get a default
            ' object instead.
            vResult = New multiStoreInfo
            displayError(ex, defineVariable.errorType.none, True, "", True)
        Finally
            If tmpCurrentCommandConState = ConnectionState.Closed Then
                vMyDBConnection.Close()
            End If
        End Try
        Return vResult
    End Function

#End Region

#Region "Item Image"

    ''' <summary>
    ''' Returns True when at least one itemImage row has this itemID and type. An error also returns
    ''' True, so a caller that inserts only when this returns False will not insert after a failed
    ''' lookup.
    ''' </summary>
    Public Function isItemImageExist(ByVal initItemID As String, ByVal initType As Integer) As Boolean
        Dim vMyDBReader As System.Data.Common.DbDataReader
        Dim vMyDBConnection As System.Data.Common.DbConnection
        Dim vMyDBCommand As System.Data.Common.DbCommand
        Dim vSB As New StringBuilder
        Dim vResult As Boolean
        vMyDBConnection = DBfactory.CreateConnection
        vMyDBConnection.ConnectionString = rstConString
        vMyDBCommand = vMyDBConnection.CreateCommand
        vMyDBCommand.CommandType = CommandType.Text
        vMyDBCommand.Connection = vMyDBConnection
        ' Only the ID column is read, because the method needs to know whether a row exists, not
        ' what it holds.
        vSB.Append("SELECT  ID FROM [itemImage] where  itemID  = ? and type = ?")
        cmdParameterAdd("@itemID", DbType.String, initItemID, vMyDBCommand)
        ' The parameters are added in the same order as the itemID and type markers.
        cmdParameterAdd("@Type", DbType.Int32, initType, vMyDBCommand)
        vMyDBCommand.CommandText = vSB.ToString

        Dim tmpCurrentCommandConState = vMyDBConnection.State
        Try


            If vMyDBConnection.State = ConnectionState.Closed Then
                vMyDBConnection.Open()
            End If


            qualifyParameterDBCommand(vMyDBCommand)
            vMyDBReader = vMyDBCommand.ExecuteReader(CommandBehavior.Default)
            ' Any number of matching rows gives the same True. For example, two images with the
            ' same itemID and type still give True.
            While vMyDBReader.Read
                vResult = True
            End While
            vMyDBReader.Close()

        Catch ex As Exception
            ' Failure reports True rather than False.
            vResult = True
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If tmpCurrentCommandConState = ConnectionState.Closed Then
                vMyDBConnection.Close()
            End If
        End Try
        Return vResult
    End Function

    ''' <summary>
    ''' Inserts one itemImage row. Returns True when the database reports at least one affected row,
    ''' and False on zero rows or any exception.
    ''' </summary>
    Public Function addItemImage(ByVal initItemImage As itemImage) As Boolean
        Dim vMyDBConnection As System.Data.Common.DbConnection
        Dim vMyDBCommand As System.Data.Common.DbCommand
        Dim vSB As New StringBuilder
        Dim vResult As Boolean


        vMyDBConnection = DBfactory.CreateConnection
        vMyDBConnection.ConnectionString = rstConString
        vMyDBCommand = vMyDBConnection.CreateCommand
        vMyDBCommand.CommandType = CommandType.Text
        vMyDBCommand.Connection = vMyDBConnection

        With initItemImage
            ' Eleven columns are listed and eleven ? markers follow, one for each cmdParameterAdd
            ' below in the same order.
            vSB.AppendLine(" INSERT INTO [dbo].[itemImage]")
            vSB.AppendLine(" ([ID]")
            vSB.AppendLine(" ,[itemID]")
            vSB.AppendLine(" ,[smallImage]")
            vSB.AppendLine(" ,[mediumImage]")
            vSB.AppendLine(" ,[largeImage]")
            vSB.AppendLine(" ,[type]")
            vSB.AppendLine(" ,[storeID]")
            vSB.AppendLine(" ,[lastUpdateTime]")
            vSB.AppendLine(" ,[sychroTime],[thumbnail1],[thumbnail2])")
            vSB.AppendLine(" VALUES (?,?,?,?,?,?,?,?,?,?,?)")
            cmdParameterAdd("@ID", DbType.String, .vID, vMyDBCommand)
            cmdParameterAdd("@itemID", DbType.String, .vItemID, vMyDBCommand)
            ' Each image property goes through getImageInByte before binding as binary.
            cmdParameterAdd("@smallImage", DbType.Binary, getImageInByte(.vSmallImage), vMyDBCommand)
            cmdParameterAdd("@mediumImage", DbType.Binary, getImageInByte(.vMediumImage), vMyDBCommand)
            cmdParameterAdd("@largeImage", DbType.Binary, getImageInByte(.vLargeImage), vMyDBCommand)
            cmdParameterAdd("@type", DbType.Int32, .vType, vMyDBCommand)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, vMyDBCommand)
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, vMyDBCommand)
            cmdParameterAdd("@sychroTime", DbType.DateTime, .vSychroTime, vMyDBCommand)
            cmdParameterAdd("@thumbnail1", DbType.Binary, getImageInByte(.vThumbnail1), vMyDBCommand)
            cmdParameterAdd("@thumbnail2", DbType.Binary, getImageInByte(.vThumbnail2), vMyDBCommand)
        End With

        ' The command text is set after the parameters are added. Parameters bind by ? marker
        ' position when the command executes, so this order is fine.
        vMyDBCommand.CommandText = vSB.ToString

        Dim tmpCurrentCommandConState = vMyDBConnection.State
        Try


            If vMyDBConnection.State = ConnectionState.Closed Then
                vMyDBConnection.Open()
            End If

            qualifyParameterDBCommand(vMyDBCommand)
            ' ExecuteNonQuery returns the number of affected rows, and a single-row insert gives 1
            ' on success.
            If vMyDBCommand.ExecuteNonQuery = 0 Then
                vResult = False
            Else
                vResult = True
            End If
        Catch ex As Exception
            ' Errors such as a duplicate key end up here and return False after displayError.
            vResult = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If tmpCurrentCommandConState = ConnectionState.Closed Then
                vMyDBConnection.Close()
            End If
        End Try
        Return vResult

    End Function

    ''' <summary>
    ''' Updates every itemImage row that matches itemID and type, replacing its images, storeID and
    ''' lastUpdateTime. ID and sychroTime are left unchanged. Returns True if any row changed.
    ''' </summary>
    Public Function updateItemImage(ByVal initItemImage As itemImage) As Boolean
        Dim vMyDBConnection As System.Data.Common.DbConnection
        Dim vMyDBCommand As System.Data.Common.DbCommand
        Dim vSB As New StringBuilder
        Dim vResult As Boolean


        vMyDBConnection = DBfactory.CreateConnection
        vMyDBConnection.ConnectionString = rstConString
        vMyDBCommand = vMyDBConnection.CreateCommand
        vMyDBCommand.CommandType = CommandType.Text
        vMyDBCommand.Connection = vMyDBConnection

        With initItemImage
            ' Nine SET markers are followed by two WHERE markers, so eleven parameters are needed
            ' in exactly this order.
            vSB.AppendLine(" UPDATE [dbo].[itemImage]")
            ' itemID is set to the same value the WHERE clause matches on, so the row keeps its
            ' itemID.
            vSB.AppendLine(" SET [itemID] = ?")
            vSB.AppendLine(" ,[smallImage] = ?")
            vSB.AppendLine(" ,[mediumImage] = ?")
            vSB.AppendLine(" ,[largeImage] = ?")
            vSB.AppendLine(" ,[type] = ?")
            vSB.AppendLine(" ,[storeID] = ?")
            vSB.AppendLine(" ,[lastUpdateTime] = ?")
            vSB.AppendLine(" ,[thumbnail1] = ?")
            vSB.AppendLine(" ,[thumbnail2] = ?")
            ' The rows are matched by itemID and type, not by ID. If several rows share both
            ' values, all of them receive the same images.
            vSB.AppendLine(" WHERE itemID = ? and type = ?")
            cmdParameterAdd("@itemID", DbType.String, .vItemID, vMyDBCommand)
            cmdParameterAdd("@smallImage", DbType.Binary, getImageInByte(.vSmallImage), vMyDBCommand)
            cmdParameterAdd("@mediumImage", DbType.Binary, getImageInByte(.vMediumImage), vMyDBCommand)
            cmdParameterAdd("@largeImage", DbType.Binary, getImageInByte(.vLargeImage), vMyDBCommand)
            cmdParameterAdd("@type", DbType.Int32, .vType, vMyDBCommand)
            cmdParameterAdd("@storeID", DbType.String, .vStoreID, vMyDBCommand)
            cmdParameterAdd("@lastUpdateTime", DbType.DateTime, .vLastUpdateTime, vMyDBCommand)
            cmdParameterAdd("@thumbnail1", DbType.Binary, getImageInByte(.vThumbnail1), vMyDBCommand)
            cmdParameterAdd("@thumbnail2", DbType.Binary, getImageInByte(.vThumbnail2), vMyDBCommand)


            ' The WHERE values reuse .vItemID and .vType under different names, and fill the last
            ' two markers.
            cmdParameterAdd("@itemID1", DbType.String, .vItemID, vMyDBCommand)
            cmdParameterAdd("@type2", DbType.Int32, .vType, vMyDBCommand)
        End With

        vMyDBCommand.CommandText = vSB.ToString

        Dim tmpCurrentCommandConState = vMyDBConnection.State
        Try


            If vMyDBConnection.State = ConnectionState.Closed Then
                vMyDBConnection.Open()
            End If

            qualifyParameterDBCommand(vMyDBCommand)
            ' Zero affected rows means nothing matched itemID and type, and the method returns
            ' False without inserting.
            If vMyDBCommand.ExecuteNonQuery = 0 Then
                vResult = False
            Else
                vResult = True
            End If
        Catch ex As Exception
            vResult = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If tmpCurrentCommandConState = ConnectionState.Closed Then
                vMyDBConnection.Close()
            End If
        End Try
        Return vResult
    End Function

    ''' <summary>
    ''' Deletes itemImage rows by the row's ID and type, unlike the lookup and update methods, which
    ''' match on itemID. Returns True when at least one row was removed.
    ''' </summary>
    Public Function deletedItemImage(ByVal initID As String, ByVal initType As Integer) As Boolean
        Dim vMyDBConnection As System.Data.Common.DbConnection
        Dim vMyDBCommand As System.Data.Common.DbCommand
        Dim vSB As New StringBuilder
        Dim vResult As Boolean
        vMyDBConnection = DBfactory.CreateConnection
        vMyDBConnection.ConnectionString = rstConString
        vMyDBCommand = vMyDBConnection.CreateCommand
        vMyDBCommand.CommandType = CommandType.Text
        vMyDBCommand.Connection = vMyDBConnection
        ' The markers take the ID first and then the type, matching the order of the two
        ' parameters added below.
        vSB.AppendLine(" DELETE FROM  [itemImage]  WHERE ID = ?  and type = ? ")
        cmdParameterAdd("@ID", DbType.String, initID, vMyDBCommand)
        cmdParameterAdd("@type", DbType.Int32, initType, vMyDBCommand)
        vMyDBCommand.CommandText = vSB.ToString

        Dim tmpCurrentCommandConState = vMyDBConnection.State
        Try


            If vMyDBConnection.State = ConnectionState.Closed Then
                vMyDBConnection.Open()
            End If

            qualifyParameterDBCommand(vMyDBCommand)
            ' Deleting an ID that is not present affects 0 rows, so the method returns False
            ' without raising an error.
            If vMyDBCommand.ExecuteNonQuery = 0 Then
                vResult = False
            Else
                vResult = True
            End If
        Catch ex As Exception
            ' An exception is reported through displayError and returns False, the same result as
            ' a delete that matched nothing.
            vResult = False
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If tmpCurrentCommandConState = ConnectionState.Closed Then
                vMyDBConnection.Close()
            End If
        End Try
        Return vResult


    End Function


#End Region


End Class

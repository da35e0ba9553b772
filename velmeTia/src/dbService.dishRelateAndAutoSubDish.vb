' Reads and writes menu records in the restaurantPos database: single dishes, sub-dishes by food
' type or sub-dish type, dish-to-sub-dish links in menuDishRelate, and automatic sub-dishes in
' menuAutoSubDish. Each method that queries the database builds its own connection from DBfactory
' and rstConString, fills a text command whose ? placeholders are bound by position, opens the
' connection, calls qualifyParameterDBCommand, executes, and closes the connection in Finally.
' Exceptions are passed to displayError and turned into an empty object, an empty list or False,
' so a caller cannot tell a failed query from one that found nothing. The save methods pair an
' existence check with an update or an add.
Imports System.Data.Common
Imports System.Text
Imports System.Transactions
Imports Newtonsoft.Json
Imports POSLink2

Partial Public Class dbService
#Region "DB METHODS"

    ''' <summary>
    ''' Returns the dish row for initDishID, optionally limited to one store, mapped onto a new
    ''' menuDish. If no row matches, the freshly constructed menuDish comes back unchanged; if
    ''' anything throws while reading, a new empty menuDish replaces any partly filled one.
    ''' initIsShowMsg is passed through to displayError and applies only to that error path.
    ''' </summary>
    Public Function getMenuDish(initDishID As String, Optional initIsShowMsg As Boolean = True, Optional initStoreID As String = "") As menuDish
        Dim result As New menuDish
        ' A new connection starts Closed, so preRstState below is Closed and the Finally block
        ' closes this connection on every path.
        Dim rstConn As DbConnection = DBfactory.CreateConnection
        rstConn.ConnectionString = rstConString

        Dim cmd As DbCommand = rstConn.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = rstConn
        Dim strSQL As New StringBuilder
        strSQL.Append("SELECT * FROM [restaurantPos].[dbo].[menuDish] Where dishID = ? ")
        ' Parameters are bound to the ? markers by position, so they must be added in the same
        ' order as their markers appear in the SQL text; the storeID parameter therefore has to
        ' follow dishID.
        cmdParameterAdd("@dishID", DbType.String, initDishID, cmd)

        ' An empty initStoreID adds no store filter, so a dishID stored under several stores can
        ' return more than one row.
        If initStoreID <> "" Then
            strSQL.Append(" and storeID = ? ")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, cmd)
        End If
        cmd.CommandText = strSQL.ToString
        Dim preRstState As ConnectionState = rstConn.State
        Try
            If rstConn.State = ConnectionState.Closed Then
                rstConn.Open()
            End If
            ' Called after the connection is open and after all parameters have been added, just
            ' before the command runs; every query method in this class keeps that order.
            qualifyParameterDBCommand(cmd)
            Dim reader As DbDataReader = cmd.ExecuteReader(Data.CommandBehavior.Default)
            ' With several matching rows, each row runs through this block: scalar fields end up
            ' holding the last row's values, while the name and price lists keep growing by two
            ' names and eleven prices per row.
            While reader.Read
                With result
                    .vItemID = reader("dishID").ToString
                    .vMenuNo = reader("menuNo").ToString
                    .vAbbr = reader("abbr").ToString

                    ' Names are appended in column order, so for one row name1 is the first entry
                    ' and name2 the second.
                    .vDishName.Add(reader("name1").ToString)
                    .vDishName.Add(reader("name2").ToString)

                    ' The eleven prices are appended in a fixed order, so for one row index 0 is
                    ' smallPrice, 5 is normalPrice and 10 is chefPrice. CDbl on a NULL column
                    ' throws, and the outer Catch then discards the whole dish.
                    .vDishPrice.Add(CDbl(reader("smallPrice")))
                    .vDishPrice.Add(CDbl(reader("mediumPrice")))
                    .vDishPrice.Add(CDbl(reader("largePrice")))
                    .vDishPrice.Add(CDbl(reader("lunchPrice")))
                    .vDishPrice.Add(CDbl(reader("comboPrice")))
                    .vDishPrice.Add(CDbl(reader("normalPrice")))
                    .vDishPrice.Add(CDbl(reader("rollPrice")))
                    .vDishPrice.Add(CDbl(reader("handRollPrice")))
                    .vDishPrice.Add(CDbl(reader("sushiPrice")))
                    .vDishPrice.Add(CDbl(reader("sashimiPrice")))
                    .vDishPrice.Add(CDbl(reader("chefPrice")))

                    .vIntroduction = reader("introduction").ToString
                    .vFoodTypeID = reader("foodTypeID").ToString
                    .vImage = reader("image").ToString
                    .vColor = reader("color").ToString

                    .vFoodTypeID = reader("foodTypeID").ToString
                    ' defaultSize, printToWhere, position and the accessory and request columns
                    ' are converted directly with CInt or CBool, so a NULL in any of them also
                    ' ends in the outer Catch.
                    .vDefaultSize = CInt(reader("defaultSize"))
                    .vPrintToWhere = CInt(reader("printToWhere"))

                    .vPosition = CInt(reader("position"))
                    .vIsAutoAccessory = CBool(reader("isAutoAccessory"))
                    .vIsSelectAccessorySize = CBool(reader("isSelectAccessorySize"))
                    .vNumberOfAccessory = CInt(reader("numberOfAccessory"))
                    .vIsAutoRequest = CBool(reader("isAutoRequest"))
                    .vIsSelectRequestSize = CBool(reader("isSelectRequestSize"))
                    .vNumberOfRequest = CInt(reader("numberOfRequest"))
                    .vIsOpenPrice = CBool(reader("isOpenPrice"))
                    .vIsScaleItem = CBool(reader("isScaleItem"))
                    .vDefaultAccessorySize = CInt(reader("defaultAccessorySize"))

                    .vStrItemDiscount = reader("strItemDiscount").ToString
                    ' Flags read through valDB with 0 as the second argument are compared with 0:
                    ' 0 becomes False and any other value, for example 1 or 2, becomes True.
                    .vEnableItemDiscount = If(valDB(reader("enableItemDiscount"), 0) = 0, False, True)
                    .vEnableItemScheduleDiscount = If(valDB(reader("enableItemScheduleDiscount"), 0) = 0, False, True)
                    .vTaxID = reader("taxID").ToString
                    .vAccessoryFT = reader("accessoryFt").ToString
                    .vRequestFT = reader("requestFT").ToString
                    .vIsInventory = If(valDB(reader("isInventory"), 0) = 0, False, True)
                    .vCookingStyleFt = reader("cookingStyleFt").ToString
                    .vIsUseAdvancePrice = If(valDB(reader("isUseAdvancePrice"), 0) = 0, False, True)
                    .vStrAdvancePrice = reader("strAdvancePrice").ToString
                    .vStoreID = reader("storeID").ToString
                    ' A lastUpdateTime that fails CDate is swallowed here, so vLastUpdateTime
                    ' keeps its prior value and the remaining columns are still read.
                    Try
                        .vLastUpdateTime = CDate(reader("lastUpdateTime"))
                    Catch ex As Exception

                    End Try
                    .vIsWebOrder = If(valDB(reader("isWebOrder"), 0) = 0, False, True)
                    .vIsSpicy = If(valDB(reader("isSpicy"), 0) = 0, False, True)
                    .vIsAutoDish = If(valDB(reader("isAutoDish"), 0) = 0, False, True)
                    .vTypeDish = CInt(valDB(reader("typeDish"), 0))
                    .vAutoDishFtID = reader("autoDishFtID").ToString
                    .vNumOfAutoDish = CInt(valDB(reader("numOfAutoDish"), 0))
                    .vXmlDish = reader("xmlDish").ToString
                    .vTypeDishGroup = CInt(valDB(reader("typeDishGroup"), 0))
                    .vDisplayName = reader("displayName").ToString
                    .vIsUseDefaultPrice = If(valDB(reader("isUsedDefaultPrice"), 0) = 0, False, True)
                    .vLinkToAnotherFoodType = reader("linkToAnotherFoodType").ToString
                    .vNetWeight = valDB(reader("netWeight"), 0)
                    .vUnitForItem = reader("unitForItem").ToString
                    .vDisplayName2 = reader("displayName2").ToString
                    .vIsOutOfStock = If(valDB(reader("isOutOfStock"), 0) = 0, False, True)
                    .vGroupDisc = CInt(valDB(reader("groupDisc"), 0))
                    .vInActive = If(valDB(reader("inActive"), 0) = 0, False, True)


                    ' Must run after vXmlDish is set, because the flag is read from that XML text.
                    ' If the tag value cannot be converted by CBool, the error is swallowed and
                    ' vDoNotShowOnReceipt stays as it was.
                    Try
                        .vDoNotShowOnReceipt = CBool(getSingleTagXml(.vXmlDish, "doNotShowOnReceipt"))
                    Catch ex As Exception

                    End Try
                    .vCode = reader("code").ToString
                End With
            End While
            reader.Close()
        Catch ex As Exception
            ' The partly filled dish is replaced so callers never receive a mix of read and
            ' default fields after a failure.
            result = New menuDish
            Call displayError(ex, defineVariable.errorType.sql, initIsShowMsg, "", True)
        Finally
            If preRstState = ConnectionState.Closed Then
                rstConn.Close()
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns sub-dishes filtered by food type or, when no food type is given, by sub-dish type,
    ''' optionally narrowed to a store. A non-empty initFoodTypeID takes priority and
    ''' initSubDishType is then ignored. Any read error yields an empty list and always shows the
    ''' error message.
    ''' </summary>
    Public Function getSubDishItemByFoodType(initFoodTypeID As String, Optional initStoreID As String = "", Optional initSubDishType As Integer = -1) As List(Of menuSubDish)
        Dim result As New List(Of menuSubDish)()
        Dim sqlWhere As New StringBuilder
        Dim rstConn As DbConnection = DBfactory.CreateConnection
        rstConn.ConnectionString = rstConString
        Dim cmd As DbCommand = rstConn.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = rstConn
        ' Example: ("", "S1", 2) skips this branch and builds "where subDishType = ? and storeID =
        ' ?" bound to 2 and "S1"; ("FT1", "", 2) builds only "where foodTypeID = ?" bound to
        ' "FT1".
        If initFoodTypeID <> "" Then
            'get all sub dish by select foodtype
            sqlWhere.Append("SELECT * FROM [restaurantPos].[dbo].[menuSubDish] ")
            If initFoodTypeID <> "" Then
                sqlWhere.Append(" where foodTypeID = ? ")
                cmdParameterAdd("@foodTypeID", DbType.String, initFoodTypeID, cmd)
            End If
        Else
            If initSubDishType <> -1 Then
                'get all sub dish by select subdishtype
                sqlWhere.Append("SELECT * FROM [restaurantPos].[dbo].[menuSubDish] ")
                sqlWhere.Append(" where subDishType = ? ")
                cmdParameterAdd("@subDishType", DbType.Int32, initSubDishType, cmd)
            Else
                ' With neither a food type nor a sub-dish type there is no WHERE clause to build,
                ' so the method returns an empty list without opening a connection.
                Return result
            End If

        End If
        ' The store filter is appended with "and", which relies on one of the branches above
        ' having already written a WHERE clause; the early return guarantees that.
        If initStoreID <> "" Then
            sqlWhere.Append(" and storeID = ? ")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, cmd)
        End If
        cmd.CommandText = sqlWhere.ToString
        Dim preRstState As ConnectionState = rstConn.State
        Try
            If rstConn.State = ConnectionState.Closed Then
                rstConn.Open()
            End If
            qualifyParameterDBCommand(cmd)
            Dim reader As DbDataReader = cmd.ExecuteReader(Data.CommandBehavior.Default)
            While reader.Read
                Dim subDish As New menuSubDish
                With subDish
                    .vItemID = reader("subDishID").ToString
                    .vAbbr = reader("abbr").ToString
                    .vSubMenuNo = reader("subMenuNo").ToString

                    .vDishName.Add(reader("name1").ToString)
                    .vDishName.Add(reader("name2").ToString)

                    .vDishPrice.Add(CDbl(reader("smallPrice")))
                    .vDishPrice.Add(CDbl(reader("mediumPrice")))
                    .vDishPrice.Add(CDbl(reader("largePrice")))
                    .vDishPrice.Add(CDbl(reader("lunchPrice")))
                    .vDishPrice.Add(CDbl(reader("comboPrice")))
                    .vDishPrice.Add(CDbl(reader("normalPrice")))
                    .vDishPrice.Add(CDbl(reader("rollPrice")))
                    .vDishPrice.Add(CDbl(reader("handRollPrice")))
                    .vDishPrice.Add(CDbl(reader("sushiPrice")))
                    .vDishPrice.Add(CDbl(reader("sashimiPrice")))
                    .vDishPrice.Add(CDbl(reader("chefPrice")))

                    .vFoodTypeID = reader("foodTypeID").ToString
                    .vImage = reader("image").ToString
                    .vColor = reader("color").ToString

                    .vFoodTypeID = reader("foodTypeID").ToString
                    .vDefaultSize = CInt(reader("defaultSize"))
                    .vPrintToWhere = CInt(reader("printToWhere"))

                    .vPosition = CInt(reader("position"))
                    .vType = CInt(reader("subDishType"))
                    ' CStr on a NULL category throws, and the Catch below then discards every
                    ' sub-dish collected so far, not just this row.
                    .vCategory = CStr(reader("category"))
                    ' A NULL cookingStyleAction is read with -1 as the valDB fallback argument,
                    ' unlike the flag columns, which use 0.
                    .vCookingStyleAction = CInt(valDB(reader("cookingStyleAction"), -1))
                    .vSizeShow = reader("sizeShow").ToString
                    .vIsUseAdvancePrice = If(valDB(reader("isUseAdvancePrice"), 0) = 0, False, True)
                    .vStrAdvancePrice = reader("strAdvancePrice").ToString
                    .vStoreID = reader("storeID").ToString
                    Try
                        .vLastUpdateTime = CDate(reader("lastUpdateTime"))
                    Catch ex As Exception

                    End Try
                    .vIsWebOrder = If(valDB(reader("isWebOrder"), 0) = 0, False, True)
                    .vIsSpicy = If(valDB(reader("isSpicy"), 0) = 0, False, True)
                    .vIsSelectSize = If(valDB(reader("IsSelectSize"), 0) = 0, False, True)
                    .vLinkToAnotherFoodType = reader("linkToAnotherFoodType").ToString
                    .vIsOpenPrice = If(valDB(reader("isOpenPrice"), 0) = 0, False, True)
                    .vXmlData = reader("xmlData").ToString
                    .vInActive = If(valDB(reader("inActive"), 0) = 0, False, True)

                End With
                result.Add(subDish)
            End While
            reader.Close()
        Catch ex As Exception
            ' Rows added before the failure are dropped, so a partial list is never returned.
            result = New List(Of menuSubDish)
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If preRstState = ConnectionState.Closed Then
                rstConn.Close()
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Updates the sub-dish when its vItemID already exists and otherwise inserts it. It returns
    ''' True only when the chosen operation reports success; a failed update does not fall back to
    ''' an insert, nor a failed insert to an update.
    ''' </summary>
    Public Function saveSubDish(initMenuSubDish As menuSubDish) As Boolean
        Dim a_ As Boolean
        If isMenuSubDishExistDB(initMenuSubDish.vItemID) Then
            If updateMenuSubDishDB(initMenuSubDish) Then
                a_ = True
            End If
        Else
            If addNewMenuSubDish(initMenuSubDish, True) Then
                a_ = True
            End If
        End If
        Return a_
    End Function

    ''' <summary>
    ''' Same update-or-insert choice as saveSubDish, keyed on the dish's vItemID.
    ''' </summary>
    Public Function saveDish(initMenuDish As menuDish) As Boolean
        Dim a_ As Boolean
        If isMenuDishExist(initMenuDish.vItemID) Then
            If updateMenuDish(initMenuDish) Then
                a_ = True
            End If
        Else
            If addMenuDish(initMenuDish, True) Then
                a_ = True
            End If
        End If
        Return a_
    End Function

    ''' <summary>
    ''' Same update-or-insert choice for a printer, keyed on vID; -1 is passed as the second
    ''' argument of the existence check.
    ''' </summary>
    Public Function savePrinter(initPinterInfo As printerInfo) As Boolean
        Dim result As Boolean
        If isPrinterExistInDB(initPinterInfo.vID, -1) Then
            If updateSinglePrinter(initPinterInfo) Then
                result = True
            End If
        Else ' add new one
            If addNewSinglePrinter(initPinterInfo, True) Then
                result = True

            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Inserts one link between a dish and a sub-dish of the given type. It does not look for an
    ''' existing pair first, so isDishRelateExist has to be consulted separately to avoid duplicate
    ''' links. It returns True only when exactly one row is reported inserted.
    ''' </summary>
    Public Function addDishRelate(initDishID As String, initSubDishID As String, initSubType As defineVariable.subDishType) As Boolean
        Dim result As Boolean
        Dim strSQL As New StringBuilder

        Dim rstConn As DbConnection = DBfactory.CreateConnection
        rstConn.ConnectionString = rstConString

        Dim cmd As DbCommand = rstConn.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = rstConn

        strSQL.Append("INSERT INTO [restaurantPos].[dbo].[menuDishRelate]")
        strSQL.Append("  ([dishID],[subDishID],[type]) VALUES (?,?,?)")
        cmdParameterAdd("@dishID", DbType.String, initDishID, cmd)
        cmdParameterAdd("@subDishID", DbType.String, initSubDishID, cmd)
        ' The enum value is bound as Int32, so the stored type column holds the numeric value of
        ' defineVariable.subDishType.
        cmdParameterAdd("@type", DbType.Int32, initSubType, cmd)
        cmd.CommandText = strSQL.ToString

        Dim preRstState As ConnectionState = rstConn.State
        Try
            If rstConn.State = ConnectionState.Closed Then
                rstConn.Open()
            End If
            qualifyParameterDBCommand(cmd)
            If cmd.ExecuteNonQuery() = 1 Then
                result = True
            Else
                result = False
            End If

        Catch ex As Exception
            result = False
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If preRstState = ConnectionState.Closed Then
                rstConn.Close()
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Inserts an automatic sub-dish for a food type under a caller-supplied ID. That ID is later
    ''' the only key deleteAutoSubDish accepts, so the caller must keep it. Success means exactly
    ''' one row inserted; errors are reported and return False.
    ''' </summary>
    Public Function addAutoSubDish(initSubDishID As String, initSubType As defineVariable.subDishType, initFoodTypeID As String, initID As String) As Boolean
        Dim result As Boolean
        Dim strSQL As New StringBuilder

        Dim rstConn As DbConnection = DBfactory.CreateConnection
        rstConn.ConnectionString = rstConString

        Dim cmd As DbCommand = rstConn.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = rstConn

        strSQL.Append("INSERT INTO [restaurantPos].[dbo].[menuAutoSubDish]")
        strSQL.Append("  ([subDishID],[type],[foodTypeID],[ID]) VALUES (?,?,?,?)")
        cmdParameterAdd("@subDishID", DbType.String, initSubDishID, cmd)
        cmdParameterAdd("@type", DbType.Int32, initSubType, cmd)
        cmdParameterAdd("@foodTypeID", DbType.String, initFoodTypeID, cmd)
        cmdParameterAdd("@ID", DbType.String, initID, cmd)
        cmd.CommandText = strSQL.ToString

        Dim preRstState As ConnectionState = rstConn.State
        Try
            If rstConn.State = ConnectionState.Closed Then
                rstConn.Open()
            End If
            qualifyParameterDBCommand(cmd)
            If cmd.ExecuteNonQuery() = 1 Then
                result = True
            Else
                result = False
            End If

        Catch ex As Exception
            result = False
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If preRstState = ConnectionState.Closed Then
                rstConn.Close()
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Reports whether at least one link row exists for the dish and sub-dish pair; the type column
    ''' is selected but not checked.
    ''' </summary>
    Public Function isDishRelateExist(initDishID As String, initSubDishID As String) As Boolean
        Dim result As Boolean

        Dim strSQL As New StringBuilder
        Dim tmpStoreInfo As New storeInfo

        Dim rstConn As DbConnection = DBfactory.CreateConnection
        rstConn.ConnectionString = rstConString

        Dim cmd As DbCommand = rstConn.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = rstConn

        strSQL.Append("SELECT [dishID],[subDishID],[type]")
        strSQL.Append(" FROM [restaurantPos].[dbo].[menuDishRelate]")
        strSQL.Append(" where dishID = ? and subDishID = ?")
        cmdParameterAdd("@dishID", DbType.String, initDishID, cmd)
        cmdParameterAdd("@subDishID", DbType.String, initSubDishID, cmd)
        cmd.CommandText = strSQL.ToString

        Dim preRstState As ConnectionState = rstConn.State
        Try
            If rstConn.State = ConnectionState.Closed Then
                rstConn.Open()
            End If
            qualifyParameterDBCommand(cmd)
            Dim reader As DbDataReader = cmd.ExecuteReader(Data.CommandBehavior.Default)
            ' Any returned row sets True and further rows change nothing; with no rows the Boolean
            ' keeps its default of False.
            While reader.Read
                result = True
            End While
            reader.Close()
        Catch ex As Exception
            ' A query error also returns False, the same answer as a missing link.
            result = False
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If preRstState = ConnectionState.Closed Then
                rstConn.Close()
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Reports whether the sub-dish is set as automatic for the food type. It matches on subDishID
    ''' and foodTypeID rather than on the ID used by deleteAutoSubDish. Errors return False, as for
    ''' a missing row.
    ''' </summary>
    Public Function isAutoSubDishExist(initSubDishID As String, initFoodTypeID As String) As Boolean
        Dim result As Boolean

        Dim strSQL As New StringBuilder
        Dim tmpStoreInfo As New storeInfo

        Dim rstConn As DbConnection = DBfactory.CreateConnection
        rstConn.ConnectionString = rstConString

        Dim cmd As DbCommand = rstConn.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = rstConn

        strSQL.Append("SELECT [subDishID],[type]")
        strSQL.Append(" FROM [restaurantPos].[dbo].[menuAutoSubDish]")
        strSQL.Append(" where subDishID = ? and foodTypeID = ?")
        cmdParameterAdd("@subDishID", DbType.String, initSubDishID, cmd)
        cmdParameterAdd("@foodTypeID", DbType.String, initFoodTypeID, cmd)
        cmd.CommandText = strSQL.ToString

        Dim preRstState As ConnectionState = rstConn.State
        Try
            If rstConn.State = ConnectionState.Closed Then
                rstConn.Open()
            End If
            qualifyParameterDBCommand(cmd)
            Dim reader As DbDataReader = cmd.ExecuteReader(Data.CommandBehavior.Default)
            While reader.Read
                result = True
            End While
            reader.Close()
        Catch ex As Exception
            result = False
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If preRstState = ConnectionState.Closed Then
                rstConn.Close()
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Deletes the link row for the dish and sub-dish pair, matching any type.
    ''' </summary>
    Public Function deleteDishRelate(initDishID As String, initSubDishID As String) As Boolean
        Dim result As Boolean

        Dim strSQL As New StringBuilder

        Dim rstConn As DbConnection = DBfactory.CreateConnection
        rstConn.ConnectionString = rstConString

        Dim cmd As DbCommand = rstConn.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = rstConn

        strSQL.Append("DELETE FROM [restaurantPos].[dbo].[menuDishRelate]")
        strSQL.Append(" where dishID = ? and subDishID = ?")
        cmdParameterAdd("@dishID", DbType.String, initDishID, cmd)
        cmdParameterAdd("@subDishID", DbType.String, initSubDishID, cmd)
        cmd.CommandText = strSQL.ToString

        Dim preRstState As ConnectionState = rstConn.State
        Try
            If rstConn.State = ConnectionState.Closed Then
                rstConn.Open()
            End If
            qualifyParameterDBCommand(cmd)
            ' Success requires exactly one affected row. If two duplicate links existed, both are
            ' deleted, ExecuteNonQuery returns 2, and the method reports False even though the
            ' pair is gone; with no matching row it returns 0 and also False.
            If cmd.ExecuteNonQuery() = 1 Then
                result = True
            Else
                result = False
            End If
        Catch ex As Exception
            result = False
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If preRstState = ConnectionState.Closed Then
                rstConn.Close()
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Deletes automatic sub-dish rows by the ID given to addAutoSubDish.
    ''' </summary>
    Public Function deleteAutoSubDish(initID As String) As Boolean
        Dim result As Boolean

        Dim strSQL As New StringBuilder

        Dim rstConn As DbConnection = DBfactory.CreateConnection
        rstConn.ConnectionString = rstConString

        Dim cmd As DbCommand = rstConn.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = rstConn

        strSQL.Append("DELETE FROM [restaurantPos].[dbo].[menuAutoSubDish]")
        strSQL.Append(" where ID = ?")
        cmdParameterAdd("@ID", DbType.String, initID, cmd)
        cmd.CommandText = strSQL.ToString

        Dim preRstState As ConnectionState = rstConn.State
        Try
            If rstConn.State = ConnectionState.Closed Then
                rstConn.Open()
            End If
            qualifyParameterDBCommand(cmd)
            ' Unlike deleteDishRelate, any positive count is success, so deleting two rows that
            ' share one ID returns True; only 0 affected rows or an error returns False.
            If cmd.ExecuteNonQuery() > 0 Then
                result = True
            Else
                result = False
            End If
        Catch ex As Exception
            result = False
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If preRstState = ConnectionState.Closed Then
                rstConn.Close()
            End If
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Lists the sub-dishes linked to a dish for one sub-dish type, each carrying both sub-dish
    ''' names for display. An error returns an empty list after the message is shown.
    ''' </summary>
    Public Function getMenuDishRelate(initDishID As String, initType As defineVariable.subDishType) As List(Of dishRelate)
        Dim result As New List(Of dishRelate)()

        Dim rstConn As DbConnection = DBfactory.CreateConnection
        rstConn.ConnectionString = rstConString

        Dim cmd As DbCommand = rstConn.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = rstConn

        Dim str As New StringBuilder
        str.Append("SELECT name1,name2,dishRelate.[dishID],dishRelate.[subDishID],dishRelate.[type] ")
        str.Append(" FROM [restaurantPos].[dbo].[menuDishRelate] as dishRelate ")
        ' The inner join drops links whose subDishID has no menuSubDish row. A sub-dish with rows
        ' under two stores produces two entries for the same link, because the join has no store
        ' filter.
        str.Append(" inner join [restaurantPos].[dbo].[menuSubDish] as menuSubDish ")
        str.Append(" on  menuSubDish.subDishID = dishRelate.subDishID")
        ' The type filter binds the enum as Int32, so only links stored with that numeric type are
        ' returned.
        str.Append(" where dishRelate.dishID = ? and dishRelate.type = ?")
        cmdParameterAdd("@dishID", DbType.String, initDishID, cmd)
        cmdParameterAdd("@type", DbType.Int32, initType, cmd)

        cmd.CommandText = str.ToString

        Dim preRstState As ConnectionState = rstConn.State
        Try
            If rstConn.State = ConnectionState.Closed Then
                rstConn.Open()
            End If
            qualifyParameterDBCommand(cmd)
            Dim reader As DbDataReader = cmd.ExecuteReader(Data.CommandBehavior.Default)
            While reader.Read
                Dim subDish As New dishRelate
                subDish.vDishID = reader("dishID").ToString
                subDish.vSubDishID = reader("subDishID").ToString
                subDish.vType = CInt(reader("type"))
                With subDish
                    ' name1 and name2 are added as the raw column values rather than through
                    ' ToString, so they keep the database value as returned by the reader.
                    .vSubDishName.Add(reader("name1"))
                    .vSubDishName.Add(reader("name2"))
                End With
                result.Add(subDish)
            End While
            reader.Close()
        Catch ex As Exception
            result = New List(Of dishRelate)
            Call displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If preRstState = ConnectionState.Closed Then
                rstConn.Close()
            End If
        End Try
        Return result
    End Function

#End Region
End Class

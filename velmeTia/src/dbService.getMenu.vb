' Reads menu records (food types, sub-dishes and dishes) from the restaurant POS database and maps
' each row's columns onto menuFoodType, menuSubDish or menuDish objects. Every method follows the
' same path: create a connection from DBfactory, build SQL text with positional ? placeholders,
' add parameters through cmdParameterAdd in the same order as those placeholders, open the
' connection, pass the command to qualifyParameterDBCommand, then read rows. The connection state
' is recorded before opening, and the Finally block closes only a connection that started closed.
' Any exception during the query or the mapping goes to displayError and is replaced by an empty
' result, so callers get an empty object or list instead of an exception.
Partial Public Class dbService

#Region "GET"
    ''' <summary>
    ''' Returns the food type whose foodTypeID matches, optionally narrowed to one store;
    ''' initIsShowMsg is passed to displayError to control whether a failure is shown.
    ''' </summary>
    Public Function getSingleFoodType(ByVal initFoodTypeID As String _
                                          , Optional ByVal initIsShowMsg As Boolean = True _
                                          , Optional ByVal initStoreID As String = "") As menuFoodType

        ' Starts as an empty menuFoodType, so a query that finds no row returns this blank object
        ' rather than Nothing.
        Dim result As New menuFoodType
        Dim myConnection As System.Data.Common.DbConnection
        Dim myCommand As System.Data.Common.DbCommand
        Dim dr As System.Data.Common.DbDataReader
        ' The connection string comes from rstConString; this method has no parameter to override
        ' it, unlike getMenuDishByFoodType.
        myConnection = DBfactory.CreateConnection()
        myConnection.ConnectionString = rstConString

        myCommand = myConnection.CreateCommand
        myCommand.CommandType = CommandType.Text
        myCommand.Connection = myConnection
        myCommand.CommandText =
            "SELECT * FROM [restaurantPos].[dbo].[menuFoodType] WHERE [foodTypeID] = ? "
        ' The placeholders are positional ?, so parameters bind by the order they are added, not
        ' by their names; the foodTypeID parameter must be added before the optional storeID one.
        cmdParameterAdd("@foodTypeID", DbType.String, initFoodTypeID, myCommand)
        ' An empty initStoreID means no store filter, so rows from any store can match.
        If initStoreID <> "" Then
            myCommand.CommandText = myCommand.CommandText & " and storeID = ? "
            cmdParameterAdd("@storeID", DbType.String, initStoreID, myCommand)
        End If
        ' Captured before Open so the Finally block can tell whether this method opened the
        ' connection; a connection fresh from the factory starts Closed, so here it is always
        ' closed again.
        Dim cnState As ConnectionState = myConnection.State
        Try
            ' ConnectionState.Closed has the value 0, so this opens only a closed connection.
            If myConnection.State = 0 Then myConnection.Open()
            qualifyParameterDBCommand(myCommand) 'Add 20191119
            dr = myCommand.ExecuteReader(CommandBehavior.Default)
            ' Each row replaces result, so if several rows match (e.g. the same ID in two stores
            ' with no store filter), the last row read is returned.
            Do While dr.Read
                result = New menuFoodType
                With result
                    .vFoodTypeID = dr.Item("foodTypeID").ToString
                    .vFamilyGroup = dr.Item("familyGroup").ToString
                    .vImage = dr.Item("image").ToString
                    .vFoodTypeGroup = dr.Item("foodTypeGroup").ToString
                    .vFoodType = dr.Item("foodType").ToString
                    .vPosition = dr.Item("position").ToString
                    ' vFoodTypeName receives name1 at index 0 and name2 at index 1; callers index
                    ' the list by that order.
                    .vFoodTypeName.Add(dr.Item("name1").ToString)
                    .vFoodTypeName.Add(dr.Item("name2").ToString)
                    .vColor = dr.Item("color").ToString
                    ' CType on a DBNull type raises an exception, which the outer Catch turns into
                    ' an empty menuFoodType.
                    .vType = CType(dr.Item("type"), Integer)
                    .vLinkFoodTypeID = dr.Item("linkFoodTypeID").ToString 'add 20200527

                    '----20210503
                    .vPrintOnTopIndex = posCommonApi.valDB(dr.Item("printOnTopIndex"), 0)
                    .vIsLiquor = posCommonApi.valDB(dr.Item("isLiquor"), 0)
                    '----20210503
                    .vStoreID = dr.Item("storeID").ToString 'Add 20191118
                    ' Kept in its own Try so a null or unconvertible lastUpdateTime leaves the
                    ' property at its default instead of discarding the whole row.
                    Try
                        .vLastUpdateTime = CType(dr.Item("lastUpdateTime"), Date)
                    Catch ex As Exception
                        'ko add time
                    End Try

                    '----20220328
                    .vIsWebOrder = posCommonApi.valDB(dr.Item("isWebOrder"), 0)
                    '----20220328

                    '----20221121
                    .vTimeSectionXml = dr.Item("timeSectionXml").ToString
                    '----20221121
                    .vXmlFoodType = dr.Item("xmlFoodType").ToString 'add 20230406

                    .vSetRequestForFoodType = dr.Item("setRequestForFoodType").ToString 'add 20230421
                    .vMainGroup = dr.Item("mainGroup").ToString 'add 20230722
                    '20240729
                    .vPopUpAlphaSelect = posCommonApi.valDB(dr.Item("popUpAlphaSelect"), 0)
                    '20240729
                    .vIsAppetizer = posCommonApi.valDB(dr.Item("isAppetizer"), 0) 'add 20240911
                    .vCode = dr.Item("code").ToString 'add 20240911
                    ' vInActive is not read from a column here; it comes from the object's own
                    ' getIsActive after the other fields are filled, so it must stay after them.
                    .vInActive = .getIsActive
                End With
            Loop
            dr.Close()

        Catch ex As Exception
            ' Any failure, including a cast error on one column, discards partly filled data and
            ' returns a fresh empty object.
            result = New menuFoodType
            displayError(ex, defineVariable.errorType.sql,
                           initIsShowMsg, "", True)
        Finally
            ' Only a connection that was closed on entry is closed, leaving a caller's
            ' already-open connection as it was.
            If cnState = ConnectionState.Closed Then myConnection.Close()
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Returns the sub-dish whose subDishID matches, optionally limited to one store, with the same
    ''' empty-object result on no match or failure as getSingleFoodType.
    ''' </summary>
    Public Function getMenuSubDish(ByVal initSubDishID As String _
                       , Optional ByVal initIsShowMsg As Boolean = True _
                       , Optional ByVal initStoreID As String = "") As menuSubDish
        Dim result As New menuSubDish
        Dim myConnection As System.Data.Common.DbConnection
        Dim myCommand As System.Data.Common.DbCommand
        Dim dr As System.Data.Common.DbDataReader
        myConnection = DBfactory.CreateConnection()
        myConnection.ConnectionString = rstConString

        myCommand = myConnection.CreateCommand
        myCommand.CommandType = CommandType.Text
        myCommand.Connection = myConnection
        ' The SQL is built in a StringBuilder and copied to CommandText only after any store
        ' filter is appended.
        Dim myCommandBuilder As New System.Text.StringBuilder
        myCommandBuilder.Append("SELECT * FROM [restaurantPos].[dbo].[menuSubDish] " &
                                             "where subDishID = ?")
        cmdParameterAdd("@subDishID", DbType.String, initSubDishID, myCommand)
        ' The storeID parameter is added after subDishID so it binds to the second ? in the text.
        If initStoreID <> "" Then
            myCommandBuilder.Append(" and storeID = ? ")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, myCommand)
        End If
        myCommand.CommandText = myCommandBuilder.ToString
        Dim cnState As ConnectionState = myConnection.State
        Try
            If myConnection.State = 0 Then myConnection.Open()
            qualifyParameterDBCommand(myCommand) 'Add 20191119
            dr = myCommand.ExecuteReader(CommandBehavior.Default)
            ' As with food types, several matching rows leave only the last one in result.
            Do While dr.Read
                result = New menuSubDish
                With result
                    .vItemID = dr.Item("subDishID").ToString
                    .vAbbr = dr.Item("abbr").ToString
                    .vSubMenuNo = dr.Item("subMenuNo").ToString
                    .vDishName.Add(dr.Item("name1").ToString)
                    .vDishName.Add(dr.Item("name2").ToString)

                    ' vDishPrice is filled in a fixed order: small 0, medium 1, large 2, lunch 3,
                    ' combo 4, normal 5, roll 6, handRoll 7, sushi 8, sashimi 9, chef 10; a null
                    ' price raises on CType and empties the whole result.
                    .vDishPrice.Add(CType(dr.Item("smallPrice"), Double))
                    .vDishPrice.Add(CType(dr.Item("mediumPrice"), Double))
                    .vDishPrice.Add(CType(dr.Item("largePrice"), Double))
                    .vDishPrice.Add(CType(dr.Item("lunchPrice"), Double))
                    .vDishPrice.Add(CType(dr.Item("comboPrice"), Double))
                    .vDishPrice.Add(CType(dr.Item("normalPrice"), Double))
                    .vDishPrice.Add(CType(dr.Item("rollPrice"), Double))
                    .vDishPrice.Add(CType(dr.Item("handRollPrice"), Double))
                    .vDishPrice.Add(CType(dr.Item("sushiPrice"), Double))
                    .vDishPrice.Add(CType(dr.Item("sashimiPrice"), Double))
                    .vDishPrice.Add(CType(dr.Item("chefPrice"), Double))

                    .vFoodTypeID = dr.Item("foodTypeID").ToString
                    .vImage = dr.Item("image").ToString
                    .vColor = dr.Item("color").ToString
                    .vFoodTypeID = dr.Item("foodTypeID").ToString
                    ' defaultSize, printToWhere, position and subDishType are cast directly, so a
                    ' null in any of them ends the read through the outer Catch.
                    .vDefaultSize = CType(dr.Item("defaultSize"), Integer)
                    .vPrintToWhere = CType(dr.Item("printToWhere"), Integer)
                    .vPosition = CType(dr.Item("position"), Integer)
                    .vType = CType(dr.Item("subDishType"), Integer)
                    .vCategory = CType(dr.Item("category"), String)
                    ' cookingStyleAction is the only column here passed -1 instead of 0 as the
                    ' second argument of valDB.
                    .vCookingStyleAction = posCommonApi.valDB(dr.Item("cookingStyleAction"), -1)
                    .vSizeShow = dr.Item("sizeShow").ToString 'add 20200612
                    .vIsUseAdvancePrice = posCommonApi.valDB(dr.Item("isUseAdvancePrice"), 0) 'add 20220916
                    .vStrAdvancePrice = dr.Item("strAdvancePrice").ToString 'add 20220916
                    .vStoreID = dr.Item("storeID").ToString 'Add 20191118
                    ' A missing or bad lastUpdateTime is swallowed here so the rest of the row is
                    ' still mapped.
                    Try
                        .vLastUpdateTime = CType(dr.Item("lastUpdateTime"), Date)
                    Catch ex As Exception
                        'not update date
                    End Try

                    '----20220328
                    .vIsWebOrder = posCommonApi.valDB(dr.Item("isWebOrder"), 0)
                    '----20220328

                    '----20240501
                    .vIsSpicy = posCommonApi.valDB(dr.Item("isSpicy"), 0)
                    '----20240501
                    '----20240917
                    .vIsSelectSize = posCommonApi.valDB(dr.Item("IsSelectSize"), 0)
                    '----20240917
                    .vLinkToAnotherFoodType = dr.Item("linkToAnotherFoodType").ToString

                    .vIsOpenPrice = posCommonApi.valDB(dr.Item("isOpenPrice"), 0) '20240927
                    .vXmlData = dr.Item("xmlData").ToString

                    ' Unlike getSingleFoodType, vInActive is read straight from the inActive
                    ' column.
                    .vInActive = posCommonApi.valDB(dr.Item("inActive"), 0)
                End With
            Loop
            dr.Close()

        Catch ex As Exception
            ' Resets to an empty sub-dish so no half-mapped row reaches the caller.
            result = New menuSubDish
            displayError(ex, defineVariable.errorType.sql,
                           initIsShowMsg, "", True)
        Finally
            If cnState = ConnectionState.Closed Then myConnection.Close()
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Returns a list of dishes ordered by position; the optional arguments choose one of four
    ''' queries, checked in this order: all dishes, a list of food type IDs, a name search, then the
    ''' single initFoodTypeID.
    ''' </summary>
    Public Function getMenuDishByFoodType(ByVal initFoodTypeID As String _
                                              , Optional ByVal isGetAlLDish As Boolean = False _
                                              , Optional ByVal initStoreID As String = "" _
                                              , Optional ByVal initConString As String = "" _
                                              , Optional ByVal initListFoodTypeID As List(Of String) = Nothing _
                                              , Optional ByVal initSearchDishName As String = "" _
                                             ) As List(Of menuDish)

        Dim result As New List(Of menuDish)
        ' A non-empty initConString replaces rstConString, letting the caller read from another
        ' database.
        Dim stringCon As String = rstConString
        If initConString <> "" Then stringCon = initConString
        Dim myConnection As System.Data.Common.DbConnection
        Dim myCommand As System.Data.Common.DbCommand
        Dim dr As System.Data.Common.DbDataReader

        myConnection = DBfactory.CreateConnection()
        myConnection.ConnectionString = stringCon

        myCommand = myConnection.CreateCommand
        myCommand.CommandType = CommandType.Text
        myCommand.Connection = myConnection
        Dim myCommandBuilder As New System.Text.StringBuilder

        ' When isGetAlLDish is True, initFoodTypeID, initListFoodTypeID and initSearchDishName are
        ' all ignored.
        If isGetAlLDish = True Then

            myCommandBuilder.Append("SELECT * FROM [restaurantPos].[dbo].[menuDish] ")
            If initStoreID <> "" Then
                ' The base text here holds no "where", so the store filter always begins the where
                ' clause.
                If myCommandBuilder.ToString.Contains("where") Then
                    myCommandBuilder.Append(" and storeID = ?")
                Else
                    myCommandBuilder.Append(" where storeID = ?")
                End If
                cmdParameterAdd("@storeID", DbType.String, initStoreID, myCommand)
            End If
        ElseIf initListFoodTypeID IsNot Nothing Then

            ' Each ID adds one "foodTypeID = ?" joined by "or"; with IDs A and B the text becomes
            ' "Where ( foodTypeID = ? or foodTypeID = ? )" and A, B bind in list order.
            myCommandBuilder.Append("SELECT * FROM [restaurantPos].[dbo].[menuDish] Where ")
            Dim szFtCommand As String = ""
            For Each itemFT In initListFoodTypeID
                If szFtCommand = "" Then
                    szFtCommand = "  foodTypeID =  ? "
                Else
                    szFtCommand = szFtCommand & " or foodTypeID =  ?"
                End If
                ' The same parameter name is added once per ID; binding still works because the ?
                ' placeholders are matched by position.
                cmdParameterAdd("@foodTypeID", DbType.String, itemFT, myCommand)
            Next
            If szFtCommand <> "" Then
                ' The parentheses keep the later "and storeID = ?" applied to the whole OR group;
                ' without them AND binds tighter, and the store filter would apply only to the
                ' last ID.
                myCommandBuilder.Append(" ( " & szFtCommand & " ) ")
            End If


            ' The storeID parameter is added after all food type parameters, matching the last ?
            ' in the text.
            If initStoreID <> "" Then
                myCommandBuilder.Append(" and storeID = ?")
                cmdParameterAdd("@storeID1", DbType.String, initStoreID, myCommand)
            End If

        ElseIf initSearchDishName <> "" Then
            ' Both names are matched with LIKE and the term wrapped in %, so "rice" finds any dish
            ' whose name1 or name2 contains it; this branch applies no store filter.
            myCommandBuilder.Append("SELECT * FROM [restaurantPos].[dbo].[menuDish] Where name1 like ? or name2 like ? ")
            cmdParameterAdd("@name1", DbType.String, "%" & initSearchDishName & "%", myCommand)
            cmdParameterAdd("@name2", DbType.String, "%" & initSearchDishName & "%", myCommand)
        Else

            ' Default branch: dishes of one food type, optionally within one store.
            myCommandBuilder.Append("SELECT * FROM [restaurantPos].[dbo].[menuDish] Where foodTypeID = ? ")
            cmdParameterAdd("@foodTypeID2", DbType.String, initFoodTypeID, myCommand)

            If initStoreID <> "" Then
                myCommandBuilder.Append(" and storeID = ?")
                cmdParameterAdd("@storeID3", DbType.String, initStoreID, myCommand)
            End If
        End If

        ' Appended after every branch, so each query returns dishes sorted by position ascending.
        myCommandBuilder.Append(" order by position ASC")
        myCommand.CommandText = myCommandBuilder.ToString

        ' Same open-and-restore rule as the other methods: only a connection that started closed
        ' is closed in Finally.
        Dim cnState As ConnectionState = myConnection.State
        Try
            If myConnection.State = 0 Then myConnection.Open()
            qualifyParameterDBCommand(myCommand) 'Add 20191119

            dr = myCommand.ExecuteReader(CommandBehavior.Default)
            ' A new menuDish is built for every row and added to the list, so each matching row
            ' yields one entry.
            Do While dr.Read
                Dim itemResult As New menuDish
                With itemResult
                    .vItemID = dr.Item("dishID").ToString
                    .vMenuNo = dr.Item("menuNo").ToString
                    .vAbbr = dr.Item("abbr").ToString

                    .vDishName.Add(dr.Item("name1").ToString)
                    .vDishName.Add(dr.Item("name2").ToString)

                    ' Prices go into vDishPrice in the same eleven-slot order as in
                    ' getMenuSubDish, index 0 small through index 10 chef.
                    .vDishPrice.Add(CType(dr.Item("smallPrice"), Double))
                    .vDishPrice.Add(CType(dr.Item("mediumPrice"), Double))
                    .vDishPrice.Add(CType(dr.Item("largePrice"), Double))
                    .vDishPrice.Add(CType(dr.Item("lunchPrice"), Double))
                    .vDishPrice.Add(CType(dr.Item("comboPrice"), Double))
                    .vDishPrice.Add(CType(dr.Item("normalPrice"), Double))
                    .vDishPrice.Add(CType(dr.Item("rollPrice"), Double))
                    .vDishPrice.Add(CType(dr.Item("handRollPrice"), Double))
                    .vDishPrice.Add(CType(dr.Item("sushiPrice"), Double))
                    .vDishPrice.Add(CType(dr.Item("sashimiPrice"), Double))
                    .vDishPrice.Add(CType(dr.Item("chefPrice"), Double))

                    .vIntroduction = dr.Item("introduction").ToString
                    .vFoodTypeID = dr.Item("foodTypeID").ToString
                    .vImage = dr.Item("image").ToString
                    .vColor = dr.Item("color").ToString
                    .vFoodTypeID = dr.Item("foodTypeID").ToString
                    .vDefaultSize = CType(dr.Item("defaultSize"), Integer)
                    .vPrintToWhere = CType(dr.Item("printToWhere"), Integer)
                    .vPosition = CType(dr.Item("position"), Integer)

                    ' These Boolean and Integer columns are cast directly; a null in any of them
                    ' raises and empties the whole list through the outer Catch.
                    .vIsAutoAccessory = CType(dr.Item("isAutoAccessory"), Boolean)
                    .vIsSelectAccessorySize = CType(dr.Item("isSelectAccessorySize"), Boolean)
                    .vNumberOfAccessory = CType(dr.Item("numberOfAccessory"), Integer)

                    .vIsAutoRequest = CType(dr.Item("isAutoRequest"), Boolean)
                    .vIsSelectRequestSize = CType(dr.Item("isSelectRequestSize"), Boolean)
                    .vNumberOfRequest = CType(dr.Item("numberOfRequest"), Integer)

                    .vIsOpenPrice = CType(dr.Item("isOpenPrice"), Boolean)
                    .vIsScaleItem = CType(dr.Item("isScaleItem"), Boolean)
                    .vDefaultAccessorySize = CType(dr.Item("defaultAccessorySize"), Integer)
                    .vStrItemDiscount = dr.Item("strItemDiscount").ToString 'add 2019 08 20 
                    .vEnableItemDiscount = posCommonApi.valDB(dr.Item("enableItemDiscount"), 0) 'add 2019 08 27 
                    .vEnableItemScheduleDiscount = posCommonApi.valDB(dr.Item("enableItemScheduleDiscount"), 0) 'add 2019 08 27  
                    .vTaxID = dr.Item("taxID").ToString
                    .vAccessoryFT = dr.Item("accessoryFt").ToString
                    .vRequestFT = dr.Item("requestFT").ToString
                    .vIsInventory = posCommonApi.valDB(dr.Item("isInventory"), 0) 'Add 20190812
                    .vCookingStyleFt = dr.Item("cookingStyleFt").ToString 'add 20191001
                    .vIsUseAdvancePrice = posCommonApi.valDB(dr.Item("isUseAdvancePrice"), 0) 'add 20220916
                    .vStrAdvancePrice = dr.Item("strAdvancePrice").ToString 'add 20220916
                    .vStoreID = dr.Item("storeID").ToString 'Add 20191118
                    ' Only the lastUpdateTime cast is shielded, so a bad date does not drop the
                    ' dish.
                    Try
                        .vLastUpdateTime = CType(dr.Item("lastUpdateTime"), Date)
                    Catch ex As Exception
                        'not update date
                    End Try

                    '----20220328
                    .vIsWebOrder = posCommonApi.valDB(dr.Item("isWebOrder"), 0)
                    '----20220328

                    '----20240501
                    .vIsSpicy = posCommonApi.valDB(dr.Item("isSpicy"), 0)
                    '----20240501

                    '----20241220
                    .vIsAutoDish = posCommonApi.valDB(dr.Item("isAutoDish"), 0)
                    .vTypeDish = posCommonApi.valDB(dr.Item("typeDish"), 0)
                    .vAutoDishFtID = dr.Item("autoDishFtID").ToString
                    .vNumOfAutoDish = posCommonApi.valDB(dr.Item("numOfAutoDish"), 0)
                    .vXmlDish = dr.Item("xmlDish").ToString
                    .vTypeDishGroup = posCommonApi.valDB(dr.Item("typeDishGroup"), 0)
                    .vDisplayName = dr.Item("displayName").ToString
                    .vIsUseDefaultPrice = posCommonApi.valDB(dr.Item("isUsedDefaultPrice"), 0) ''add 20250214 but no use 
                    .vLinkToAnotherFoodType = dr.Item("linkToAnotherFoodType").ToString
                    .vNetWeight = posCommonApi.valDB(dr.Item("netWeight"), 0)
                    .vUnitForItem = dr.Item("unitForItem").ToString
                    .vDisplayName2 = dr.Item("displayName2").ToString
                    .vIsOutOfStock = posCommonApi.valDB(dr.Item("isOutOfStock"), 0)
                    .vGroupDisc = posCommonApi.valDB(dr.Item("groupDisc"), 0)
                    .vInActive = posCommonApi.valDB(dr.Item("inActive"), 0)
                    ' vDoNotShowOnReceipt is read from a tag inside vXmlDish, so it must come
                    ' after vXmlDish is set; the Try keeps a failed lookup from discarding the
                    ' dish.
                    Try
                        .vDoNotShowOnReceipt = posCommonApi.getSingleTagXml(.vXmlDish, "doNotShowOnReceipt")
                    Catch ex As Exception
                        'không có nên thoi
                    End Try

                    '----20241220

                End With
                ' The dish is added only after every column has been mapped, so a failure mid-row
                ' never adds a partial item.
                result.Add(itemResult)
            Loop
            dr.Close()
        Catch ex As Exception
            ' Dishes already read before the failure are discarded too, and the error is always
            ' shown, since this method passes True instead of a caller flag.
            result = New List(Of menuDish)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            ' Restores the connection to its entry state, closing it only if this method opened
            ' it.
            If cnState = ConnectionState.Closed Then myConnection.Close()
        End Try

        Return result
    End Function


#End Region

End Class

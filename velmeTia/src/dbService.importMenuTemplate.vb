' Imports spreadsheet menu templates into the database by reading an Excel workbook through the
' Jet provider, one sheet per kind of record, on a connection made by DBfactory. The dish and
' sub-dish imports first pass the same file to companion imports, then read their sheet row by
' row. For each row they build a menuDish or menuSubDish, fill in a missing ID, abbreviation or
' name, spread a lone normal price across every size slot, and hand rows that have a name to an
' add method. The food-type import works the same way but skips IDs that already exist. Each
' import returns a text report of attempted, successful and failed rows, and the price helpers
' treat index 5 as the normal price, matching the order in which the eleven price columns are
' added.
Imports System.Data
Imports System.Data.Common
Imports System.Drawing
Imports velmeTia.posCommonApi
Partial Public Class dbService

#Region "import"

    ''' <summary>
    ''' Returns a report rather than throwing: any exception while opening or reading stops the
    ''' loop, its message is appended to the error list, and the counts reflect only the rows
    ''' handled before it.
    ''' </summary>
    Public Function importDishTemplateToMenuDish(ByVal initfileName As String) As String
        Dim vRtn As String
        Dim vErrRowlist As String
        vErrRowlist = "Error List:" & vbCrLf
        Dim oleCnnString As String = _
            "Provider=Microsoft.Jet.Db.4.0;" _
            & "data source=" & initfileName _
            & ";Extended Properties=Excel 8.0;"
        ' Printers and food types are imported before the dish sheet is read. Their return values
        ' are discarded, so their results never appear in this method's report.
        importPrinterToMenuPrinter(initfileName)
        importFoodTypeToMenuDish(initfileName)

        Dim Xlscnn As DbConnection
        Dim Xlscmd As DbCommand
        Dim Xlsreader As DbDataReader
        Xlscnn = DBfactory.CreateConnection()
        Xlscnn.ConnectionString = oleCnnString
        Xlscmd = Xlscnn.CreateCommand
        Xlscmd.CommandType = System.Data.CommandType.Text
        Xlscmd.Connection = Xlscnn


        Dim vFoundCnt As Integer = 0
        Dim vErrCnt As Integer = 0
        Dim vCntOkImport As Integer = 0

        Xlscmd.CommandText = "SELECT * FROM [menuDish$]"
        Dim vCnnState As ConnectionState
        ' The state is captured before opening so that Finally closes the connection only if this
        ' method opened it. A connection fresh from CreateConnection starts Closed, so here it is
        ' always closed.
        vCnnState = Xlscnn.State


        Try
            If Xlscnn.State = ConnectionState.Closed Then Xlscnn.Open()

            qualifyParameterDBCommand(Xlscmd)
            Xlsreader = Xlscmd.ExecuteReader(CommandBehavior.Default)
            ' Columns read outside the inner Try blocks are required: a missing one throws into
            ' the outer Catch and ends the whole import. Columns read inside an inner Try are
            ' optional and keep the object's default when absent.
            Do While Xlsreader.Read()
                Dim vMenuDish As New menuDish()
                With vMenuDish
                    .vItemID = Xlsreader.Item("dishID").ToString()
                    ' Strips every "#" from the menu number, so "#A12" becomes "A12".
                    .vMenuNo = Xlsreader.Item("menuNo").ToString().Replace("#", "")
                    .vAbbr = Xlsreader.Item("abbr").ToString()
                    .vDishName.Add(Xlsreader.Item("name1").ToString())
                    .vDishName.Add(Xlsreader.Item("name2").ToString())
                    ' The eleven price columns are added in a fixed order that gives the list
                    ' indexes 0 to 10; normalPrice lands at index 5, which isNormalPrice and the
                    ' other price helpers rely on.
                    .vDishPrice.Add(valDB(Xlsreader.Item("smallPrice"), 0))
                    .vDishPrice.Add(valDB(Xlsreader.Item("mediumPrice"), 0))
                    .vDishPrice.Add(valDB(Xlsreader.Item("largePrice"), 0))
                    .vDishPrice.Add(valDB(Xlsreader.Item("lunchPrice"), 0))
                    .vDishPrice.Add(valDB(Xlsreader.Item("comboPrice"), 0))
                    .vDishPrice.Add(valDB(Xlsreader.Item("normalPrice"), 0))
                    .vDishPrice.Add(valDB(Xlsreader.Item("rollPrice"), 0))
                    .vDishPrice.Add(valDB(Xlsreader.Item("handRollPrice"), 0))
                    .vDishPrice.Add(valDB(Xlsreader.Item("sushiPrice"), 0))
                    .vDishPrice.Add(valDB(Xlsreader.Item("sashimiPrice"), 0))
                    .vDishPrice.Add(valDB(Xlsreader.Item("chefPrice"), 0))

                    .vFoodTypeID = Xlsreader.Item("foodTypeID").ToString()
                    .vPrintToWhere = CInt(valDB(Xlsreader.Item("printToWhere"), 0))
                    ' vFoundCnt counts only the named rows accepted before this one, so rows are
                    ' tinted light blue in alternation; rows skipped for having no name do not
                    ' shift the pattern. An optional color column read later replaces this value.
                    If vFoundCnt Mod 2 = 0 Then .vColor = convertColorToString(Color.LightBlue)
                    ' A blank dishID is built from the menu number and at most the first 20
                    ' characters of name1, e.g. menu "12" and name "Fried Rice" give "12-Fried
                    ' Rice". This runs before the name fallback below, so an empty name1 yields
                    ' just "12-".
                    If .vItemID = "" Then
                        If .vDishName(0).ToString().Length > 20 Then
                            .vItemID = .vMenuNo & "-" & .vDishName(0).ToString().Substring(0, 20)
                        Else
                            .vItemID = .vMenuNo & "-" & .vDishName(0)

                        End If
                    End If
                    If .vAbbr = "" Then
                        .vAbbr = getAbbr(.vDishName(0))

                    End If
                    ' When only the normal price is positive, every slot is set to that price. For
                    ' example, a row with 8.5 in normalPrice and 0 elsewhere ends up with 8.5 in
                    ' all eleven slots.
                    If isNormalPrice(.vDishPrice) Then
                        For i = 0 To .vDishPrice.Count - 1
                            .vDishPrice(i) = .vDishPrice(5)

                        Next

                    End If
                    .vItemID = getFormatID(.vItemID)
                    ' Each optional column gets its own Try so that a template missing one column
                    ' still imports the remaining fields of the row.
                    Try
                        .vPosition = CInt(valDB(Xlsreader.Item("position"), 0))
                    Catch ex As Exception
                    End Try
                    Try
                        .vAccessoryFT = Xlsreader.Item("accessoryFt").ToString()
                        If .vAccessoryFT <> "" Then .vAccessoryFT = .vAccessoryFT
                    Catch ex As Exception
                    End Try
                    Try
                        .vCookingStyleFt = Xlsreader.Item("cookingStyleFt").ToString()
                        If .vCookingStyleFt <> "" Then .vCookingStyleFt = .vCookingStyleFt
                    Catch ex As Exception
                    End Try
                    Try
                        .vRequestFT = Xlsreader.Item("requestFt").ToString()
                        If .vRequestFT <> "" Then .vRequestFT = .vRequestFT
                    Catch ex As Exception
                    End Try
                    Try
                        .vIsAutoAccessory = valDB(Xlsreader.Item("isAutoAccessory"), 0) <> 0
                    Catch ex As Exception
                    End Try
                    Try
                        .vIsAutoRequest = valDB(Xlsreader.Item("isAutoRequest"), 0) <> 0
                    Catch ex As Exception
                    End Try
                    Try
                        .vIntroduction = Xlsreader.Item("introduction").ToString()
                    Catch ex As Exception
                    End Try
                    ' The names fall back to each other: an empty name2 copies name1, then an
                    ' empty name1 copies name2. When both are empty they stay empty, and the check
                    ' below drops the row.
                    If .vDishName(1) = "" Then .vDishName(1) = .vDishName(0)
                    If .vDishName(0) = "" Then .vDishName(0) = .vDishName(1)
                    Try
                        .vIsOpenPrice = valDB(Xlsreader.Item("isOpenPrice"), 0) <> 0
                    Catch ex As Exception
                    End Try
                    Try
                        .vColor = Xlsreader.Item("color").ToString()
                    Catch ex As Exception
                    End Try
                    Try
                        .vIsWebOrder = valDB(Xlsreader.Item("isWebOrder"), 0) <> 0
                    Catch ex As Exception
                    End Try
                    Try
                        .vIsSpicy = valDB(Xlsreader.Item("isSpicy"), 0) <> 0
                    Catch ex As Exception
                    End Try
                    Try
                        .vInActive = valDB(Xlsreader.Item("inActive"), 0) <> 0
                    Catch ex As Exception
                    End Try
                    Try
                        .vIsScaleItem = valDB(Xlsreader.Item("isScaleItem"), 0) <> 0
                    Catch ex As Exception
                    End Try
                End With
                ' Rows with no name in either language are skipped entirely and count neither as
                ' attempted nor as errors. A failed add records the ID, both names and the food
                ' type in the error list.
                If vMenuDish.vDishName(0) <> "" Or vMenuDish.vDishName(1) <> "" Then
                    vFoundCnt = vFoundCnt + 1
                    If Not addMenuDish(vMenuDish, False) Then
                        vErrCnt = vErrCnt + 1
                        vErrRowlist = vErrRowlist & vMenuDish.vItemID & "|" & vMenuDish.vDishName(0) & "|" & vMenuDish.vDishName(1) & " | FtID=" & vMenuDish.vFoodTypeID & vbCrLf
                    Else
                        vCntOkImport = vCntOkImport + 1
                    End If
                End If
            Loop
            Xlsreader.Close()


        Catch ex As Exception
            vErrRowlist = vErrRowlist & ex.Message & vbCrLf
        Finally
            If vCnnState = ConnectionState.Closed Then
                Xlscnn.Close()
            End If
        End Try
        ' The report layout is three count lines followed by the "Error List:" header and one line
        ' per failed row or exception message.
        vRtn = "Total Try Import: " & vFoundCnt & vbCrLf & _
               "Succes Import:" & vCntOkImport & vbCrLf & _
               "Error Import: " & vErrCnt & vbCrLf & vErrRowlist
        Return vRtn
    End Function

    ''' <summary>
    ''' Reads the foodType sheet and adds each food type whose ID is not already stored. Unlike the
    ''' dish imports, its error text has no header line.
    ''' </summary>
    Public Function importFoodTypeFromTemplate(ByVal initfileName As String) As String
        Dim vRtn As String = ""
        Dim oleCnnString As String = _
            "Provider=Microsoft.Jet.Db.4.0;" _
            & "data source=" & initfileName _
            & ";Extended Properties=Excel 8.0;"

        Dim Xlscnn As DbConnection
        Dim Xlscmd As DbCommand
        Dim Xlsreader As DbDataReader
        Xlscnn = DBfactory.CreateConnection()
        Xlscnn.ConnectionString = oleCnnString
        Xlscmd = Xlscnn.CreateCommand
        Xlscmd.CommandType = System.Data.CommandType.Text
        Xlscmd.Connection = Xlscnn


        Dim vFoundCnt As Integer = 0
        Dim vErrCnt As Integer = 0
        Dim vSuccesCnt As Integer = 0
        Dim vFtName2 As String = ""
        Dim menuFt As New menuFoodType

        Xlscmd.CommandText = "SELECT * FROM [foodType$]"
        Dim vCnnState As ConnectionState
        vCnnState = Xlscnn.State
        Try
            If Xlscnn.State = ConnectionState.Closed Then Xlscnn.Open()
            qualifyParameterDBCommand(Xlscmd)
            Xlsreader = Xlscmd.ExecuteReader(CommandBehavior.Default)
            Do While Xlsreader.Read()
                menuFt = New menuFoodType
                With menuFt
                    .vFoodTypeID = Xlsreader.Item("foodTypeID").ToString()
                    ' Both names start as the raw ID, so a sheet without name columns still
                    ' produces a usable food type whose names equal its ID.
                    .vFoodTypeName.Add(Xlsreader.Item("foodTypeID").ToString())
                    .vFoodTypeName.Add(Xlsreader.Item("foodTypeID").ToString())
                    .vType = 0
                    .vColor = convertColorToString(Color.LightBlue)
                    .vFoodTypeID = getFormatID(.vFoodTypeID)
                    Try
                        .vFoodTypeGroup = Xlsreader.Item("foodTypeGroup").ToString()
                    Catch ex As Exception
                    End Try
                    Try
                        ' Two pairs of name columns are accepted. When both pairs exist,
                        ' foodTypeName1 and foodTypeName2 are read last and win over name1 and
                        ' name2.
                        .vFoodTypeName(0) = Xlsreader.Item("name1").ToString()
                    Catch ex As Exception
                    End Try
                    Try
                        .vFoodTypeName(1) = Xlsreader.Item("name2").ToString()
                    Catch ex As Exception
                    End Try

                    Try
                        .vFoodTypeName(0) = Xlsreader.Item("foodTypeName1").ToString()
                    Catch ex As Exception
                    End Try
                    Try
                        .vFoodTypeName(1) = Xlsreader.Item("foodTypeName2").ToString()
                    Catch ex As Exception
                    End Try
                    Try
                        .vPosition = CInt(valDB(Xlsreader.Item("position"), 0))
                    Catch ex As Exception

                    End Try
                End With
                ' After formatting, a row whose ID is empty is skipped. An ID that already exists
                ' counts as attempted but is neither a success nor an error, so the attempted
                ' total can exceed successes plus errors.
                If menuFt.vFoodTypeID <> "" Then
                    vFoundCnt = vFoundCnt + 1
                    If Not isFoodTypeExist(menuFt.vFoodTypeID, False) Then
                        If Not addNewFoodType(menuFt, False) Then
                            vErrCnt = vErrCnt + 1
                            vFtName2 = vFtName2 & menuFt.vFoodTypeID & "|" & menuFt.vFoodTypeName(0) & "|" & menuFt.vFoodTypeName(1) & vbCrLf
                        Else
                            vSuccesCnt = vSuccesCnt + 1

                        End If
                    End If
                End If
            Loop
            Xlsreader.Close()


        Catch ex As Exception
            vFtName2 = vFtName2 & ex.Message & vbCrLf
        Finally
            If vCnnState = ConnectionState.Closed Then
                Xlscnn.Close()
            End If
        End Try

        vRtn = "Total Try Import: " & vFoundCnt & vbCrLf & _
               "Succes Import:" & vSuccesCnt & vbCrLf & _
               "Error Import: " & vErrCnt & vbCrLf & _
               vFtName2

        Return vRtn
    End Function

    ''' <summary>
    ''' Returns True when every slot except index 5 is zero or negative, i.e. only the normal price
    ''' may be positive; an empty list also returns True. The imports use it to decide whether to
    ''' copy the normal price into every size.
    ''' </summary>
    Public Function isNormalPrice(ByVal initDishPriceArrayList As List(Of Double)) As Boolean
        Dim vRtn As Boolean = True
        For i = 0 To initDishPriceArrayList.Count - 1

            If i <> 5 Then
                If initDishPriceArrayList(i) > 0 Then
                    vRtn = False
                End If
            End If
        Next
        isNormalPrice = vRtn
    End Function
    ''' <summary>
    ''' Returns True when every slot equals the value at index 5. The list needs at least six
    ''' entries, or reading index 5 throws.
    ''' </summary>
    Public Function isOnlyOneSizeForPrice(ByVal initDishPriceArrayList As List(Of Double)) As Boolean
        Dim vRtn As Boolean = True
        For i = 0 To initDishPriceArrayList.Count - 1
            If initDishPriceArrayList(i) <> initDishPriceArrayList(5) Then
                vRtn = False
            End If
        Next
        Return vRtn
    End Function

    ''' <summary>
    ''' Decides whether a size choice should be offered. Without advance pricing it returns True as
    ''' soon as any of the first eleven prices differs from the normal price at index 5, so the list
    ''' must hold at least eleven entries. With advance pricing the decision is delegated to
    ''' takeOrderFunction. Otherwise vRtn keeps its default of False.
    ''' </summary>
    Public Function isPopSelectItemListSize(ByVal iniMenuDish As menuDish, ByVal initOrderType As String) As Boolean
        Dim vRtn As Boolean
        Dim vDefaultPriceIndex As Double = 0
        If iniMenuDish.vIsUseAdvancePrice = False Then
            vDefaultPriceIndex = iniMenuDish.vDishPrice(5) ' 5 is normal Price

            For i = 0 To 10
                If vDefaultPriceIndex <> iniMenuDish.vDishPrice(i) Then
                    vRtn = True
                    Exit For
                End If
            Next
        Else
            If takeOrderFunction.isPopSelectForAdvancePrice(initOrderType, iniMenuDish.vStrAdvancePrice) Then vRtn = True
        End If
        isPopSelectItemListSize = vRtn
    End Function

    ''' <summary>
    ''' Works like the dish import but for the menuSubDish sheet. The flag chooses whether food type
    ''' IDs are kept as written or combined with their food-type index, and it is also passed on to
    ''' the companion food-type import.
    ''' </summary>
    Public Function importSubDishTemplateToMenuSubDish(ByVal initfileName As String, ByVal initIsKeepSameFoodTypeID As Boolean) As String
        Dim vRtn As String
        Dim vErrRowlist As String
        vErrRowlist = "Error List:" & vbCrLf
        Dim oleCnnString As String = _
            "Provider=Microsoft.Jet.Db.4.0;" _
            & "data source=" & initfileName _
            & ";Extended Properties=Excel 8.0;"
        ' Runs before the sub-dish sheet is read, with the same flag; its result is discarded and
        ' is not part of this report.
        importFoodTypeToMenuSubDish(initfileName, initIsKeepSameFoodTypeID)
        Dim Xlscnn As DbConnection
        Dim Xlscmd As DbCommand
        Dim Xlsreader As DbDataReader
        Xlscnn = DBfactory.CreateConnection()
        Xlscnn.ConnectionString = oleCnnString
        Xlscmd = Xlscnn.CreateCommand
        Xlscmd.CommandType = System.Data.CommandType.Text
        Xlscmd.Connection = Xlscnn


        Dim vFoundCnt As Integer = 0
        Dim vErrCnt As Integer = 0
        Dim vSuccesCnt As Integer = 0


        Xlscmd.CommandText = "SELECT * FROM [menuSubDish$]"
        Dim vCnnState As ConnectionState
        vCnnState = Xlscnn.State
        Try
            If Xlscnn.State = ConnectionState.Closed Then Xlscnn.Open()
            qualifyParameterDBCommand(Xlscmd)
            Xlsreader = Xlscmd.ExecuteReader(CommandBehavior.Default)
            Do While Xlsreader.Read()
                Dim vMenuSubDish As New menuSubDish()
                With vMenuSubDish
                    .vItemID = Xlsreader.Item("subDishID").ToString()
                    .vAbbr = Xlsreader.Item("abbr").ToString()
                    .vSubMenuNo = Xlsreader.Item("subMenuNo").ToString()
                    .vDishName.Add(Xlsreader.Item("name1").ToString())
                    .vDishName.Add(Xlsreader.Item("name2").ToString())
                    .vDishPrice.Add(valDB(Xlsreader.Item("smallPrice"), 0))
                    .vDishPrice.Add(valDB(Xlsreader.Item("mediumPrice"), 0))
                    .vDishPrice.Add(valDB(Xlsreader.Item("largePrice"), 0))
                    .vDishPrice.Add(valDB(Xlsreader.Item("lunchPrice"), 0))
                    .vDishPrice.Add(valDB(Xlsreader.Item("comboPrice"), 0))
                    .vDishPrice.Add(valDB(Xlsreader.Item("normalPrice"), 0))
                    .vDishPrice.Add(valDB(Xlsreader.Item("rollPrice"), 0))
                    .vDishPrice.Add(valDB(Xlsreader.Item("handRollPrice"), 0))
                    .vDishPrice.Add(valDB(Xlsreader.Item("sushiPrice"), 0))
                    .vDishPrice.Add(valDB(Xlsreader.Item("sashimiPrice"), 0))
                    .vDishPrice.Add(valDB(Xlsreader.Item("chefPrice"), 0))
                    ' The type column is required here. It is read outside any inner Try and is
                    ' also part of a generated item ID.
                    .vType = CInt(valDB(Xlsreader.Item("type"), 0))
                    If initIsKeepSameFoodTypeID Then
                        .vFoodTypeID = Xlsreader.Item("foodTypeID").ToString()
                    Else
                        ' Combines the two columns with a dash, so foodTypeID "A" and
                        ' foodTypeIndex "2" give "A-2".
                        .vFoodTypeID = Xlsreader.Item("foodTypeID").ToString() & "-" & Xlsreader.Item("foodTypeIndex").ToString()
                    End If
                    ' A blank subDishID is built from the current accepted-row count, the type,
                    ' and at most 20 characters of name1, with no separator between type and name.
                    ' For example, count 3, type 1 and "Extra Sauce" give "3-1Extra Sauce".
                    If .vItemID = "" Then
                        If .vDishName(0).ToString().Length > 20 Then
                            .vItemID = vFoundCnt & "-" & .vType & .vDishName(0).ToString().Substring(0, 20)
                        Else
                            .vItemID = vFoundCnt & "-" & .vType & .vDishName(0)

                        End If
                    End If
                    If .vAbbr = "" Then
                        .vAbbr = getAbbr(.vDishName(0))
                    End If
                    If isNormalPrice(.vDishPrice) Then
                        For i = 0 To .vDishPrice.Count - 1
                            .vDishPrice(i) = .vDishPrice(5)

                        Next

                    End If
                    ' The color is set after the price step but follows the same alternating rule
                    ' as the dish import. This sheet has no color column to replace it.
                    If vFoundCnt Mod 2 = 0 Then .vColor = convertColorToString(Color.LightBlue)
                    .vItemID = getFormatID(.vItemID)
                    Try
                        .vPosition = CInt(valDB(Xlsreader.Item("position"), 0))
                    Catch ex As Exception

                    End Try

                End With
                ' As with dishes, a row needs at least one name to be attempted, and each failed
                ' add records its ID and both names.
                If vMenuSubDish.vDishName(0) <> "" Or vMenuSubDish.vDishName(1) <> "" Then
                    vFoundCnt = vFoundCnt + 1
                    If Not addNewMenuSubDish(vMenuSubDish, False) Then
                        vErrCnt = vErrCnt + 1
                        vErrRowlist = vErrRowlist & vMenuSubDish.vItemID & "|" & vMenuSubDish.vDishName(0) & "|" & vMenuSubDish.vDishName(1) & vbCrLf

                    Else
                        vSuccesCnt = vSuccesCnt + 1
                    End If
                End If
            Loop
            Xlsreader.Close()

        Catch ex As Exception
            vErrRowlist = vErrRowlist & ex.Message & vbCrLf
        Finally
            If vCnnState = ConnectionState.Closed Then
                Xlscnn.Close()
            End If
        End Try
        vRtn = "Total Try Import: " & vFoundCnt & vbCrLf & _
               "Succes Import:" & vSuccesCnt & vbCrLf & _
               "Error Import: " & vErrCnt & vbCrLf & _
               vErrRowlist

        Return vRtn
    End Function

#End Region
End Class

' Loads printer configuration rows from the printer table over the connection string in
' rstConString and turns each row into a printerInfo. Both functions run the same query and map
' columns the same way. getRstPrinterSetting also keeps only the first row seen for each device
' name. Each function opens its own connection, reads everything into a list, and closes the
' connection in Finally. Any failure is passed to displayError and the function returns an empty
' list.
Imports System.Data.Common
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Text
Imports Newtonsoft.Json
Partial Public Class dbService

#Region "Printer"
    ''' <summary>
    ''' Returns one printerInfo per table row, in the order the reader yields them, with duplicate
    ''' device names kept. An empty table gives an empty list.
    ''' </summary>
    Public Function getPrinterSetting() As List(Of printerInfo)
        Dim sql As New StringBuilder
        Dim results As New List(Of printerInfo)
        Dim con As DbConnection = Nothing
        Dim com As DbCommand = Nothing
        Dim dr As DbDataReader
        Dim vCurrentPrinter As printerInfo

        con = DBfactory.CreateConnection
        con.ConnectionString = rstConString
        com = con.CreateCommand
        com.CommandType = CommandType.Text
        com.Connection = con

        sql.Append("SELECT * FROM [restaurantPos].[dbo].[printer]")

        com.CommandText = sql.ToString
        ' The state is captured before opening so that Finally closes only a connection this
        ' method opened. The connection was created just above and starts Closed, so here it is
        ' always closed at the end.
        Dim previousConState As ConnectionState = con.State
        Try
            If con.State = ConnectionState.Closed Then
                con.Open()
            End If
            qualifyParameterDBCommand(com)

            dr = com.ExecuteReader(CommandBehavior.Default)
            While dr.Read
                vCurrentPrinter = New printerInfo
                vCurrentPrinter.vID = dr("ID").ToString
                vCurrentPrinter.vDescription = dr("description").ToString
                vCurrentPrinter.vDeviceName = dr("deviceName").ToString
                ' CInt on the raw column value fails if printerIndex, language or shrinkX holds
                ' NULL or a non-numeric value. The Catch below then discards every row already
                ' read, not just the bad one.
                vCurrentPrinter.vIndex = CInt(dr("printerIndex"))
                vCurrentPrinter.vIp = dr("ip").ToString
                vCurrentPrinter.vLanguage = CInt(dr("language"))
                vCurrentPrinter.vShrinkX = CInt(dr("shrinkX"))
                ' Each flag column goes through valDB with default 0, and any result other than 0
                ' becomes True. For example, 1 or -1 gives True and 0 gives False.
                vCurrentPrinter.vIsBarInPrintKitchen = Not (posCommonApi.valDB(dr("isBarInPrintKitchen"), 0) = 0)
                vCurrentPrinter.vIsDeliveryPrintKitchen = Not (posCommonApi.valDB(dr("isDeliveryPrintKitchen"), 0) = 0)
                vCurrentPrinter.vIsDineInPrintKitchen = Not (posCommonApi.valDB(dr("isDineInPrintKitchen"), 0) = 0)
                vCurrentPrinter.vIsPickUpPrintKitchen = Not (posCommonApi.valDB(dr("isPickUpPrintKitchen"), 0) = 0)
                vCurrentPrinter.vIsToGoPrintKitchen = Not (posCommonApi.valDB(dr("isToGoPrintKitchen"), 0) = 0)
                vCurrentPrinter.vIsStayPrintKitchen = Not (posCommonApi.valDB(dr("isStayPrintKitchen"), 0) = 0)
                vCurrentPrinter.vIsColor = Not (posCommonApi.valDB(dr("isColor"), 0) = 0)
                ' The font size goes through the same valDB default as the flags, unlike the three
                ' plain CInt columns above.
                vCurrentPrinter.vIntFontSize = CInt(posCommonApi.valDB(dr("intFontSize"), 0))
                vCurrentPrinter.vXmlNote = dr("xmlNote").ToString
                results.Add(vCurrentPrinter)
            End While


            dr.Close()

        Catch ex As Exception
            ' The list is replaced rather than trimmed, so callers never receive a partial list
            ' after an error.
            results = New List(Of printerInfo)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConState = ConnectionState.Closed Then con.Close()
        End Try

        Return results
    End Function
    ''' <summary>
    ''' Uses the same query and column mapping as getPrinterSetting but returns at most one
    ''' printerInfo per vDeviceName, keeping the first row that uses it.
    ''' </summary>
    Public Function getRstPrinterSetting() As List(Of printerInfo)
        Dim sql As New StringBuilder
        Dim results As New List(Of printerInfo)
        Dim con As DbConnection = Nothing
        Dim com As DbCommand = Nothing
        Dim dr As DbDataReader
        Dim vCurrentPrinter As printerInfo
        Dim vCheckedExist As Boolean = False
        con = DBfactory.CreateConnection
        con.ConnectionString = rstConString
        com = con.CreateCommand
        com.CommandType = CommandType.Text
        com.Connection = con

        sql.Append("SELECT * FROM [restaurantPos].[dbo].[printer]")

        com.CommandText = sql.ToString
        Dim previousConState As ConnectionState = con.State
        Try
            If con.State = ConnectionState.Closed Then
                con.Open()
            End If
            qualifyParameterDBCommand(com)

            dr = com.ExecuteReader(CommandBehavior.Default)
            While dr.Read
                vCurrentPrinter = New printerInfo
                vCurrentPrinter.vID = dr("ID").ToString
                vCurrentPrinter.vDescription = dr("description").ToString
                vCurrentPrinter.vDeviceName = dr("deviceName").ToString
                vCurrentPrinter.vIndex = CInt(dr("printerIndex"))
                vCurrentPrinter.vIp = dr("ip").ToString
                vCurrentPrinter.vLanguage = CInt(dr("language"))
                vCurrentPrinter.vShrinkX = CInt(dr("shrinkX"))
                vCurrentPrinter.vIsBarInPrintKitchen = Not (posCommonApi.valDB(dr("isBarInPrintKitchen"), 0) = 0)
                vCurrentPrinter.vIsDeliveryPrintKitchen = Not (posCommonApi.valDB(dr("isDeliveryPrintKitchen"), 0) = 0)
                vCurrentPrinter.vIsDineInPrintKitchen = Not (posCommonApi.valDB(dr("isDineInPrintKitchen"), 0) = 0)
                vCurrentPrinter.vIsPickUpPrintKitchen = Not (posCommonApi.valDB(dr("isPickUpPrintKitchen"), 0) = 0)
                vCurrentPrinter.vIsToGoPrintKitchen = Not (posCommonApi.valDB(dr("isToGoPrintKitchen"), 0) = 0)
                vCurrentPrinter.vIsStayPrintKitchen = Not (posCommonApi.valDB(dr("isStayPrintKitchen"), 0) = 0)
                vCurrentPrinter.vIsColor = Not (posCommonApi.valDB(dr("isColor"), 0) = 0)
                vCurrentPrinter.vIntFontSize = CInt(posCommonApi.valDB(dr("intFontSize"), 0))
                vCurrentPrinter.vXmlNote = dr("xmlNote").ToString
                ' The flag is reset for every row and then set by a linear scan of the rows kept
                ' so far. For example, rows with device names A, B, A give a result of A (the
                ' first row) and B, so the second A row's settings are dropped.
                vCheckedExist = False
                For Each vElement As printerInfo In results
                    If vElement.vDeviceName = vCurrentPrinter.vDeviceName Then
                        vCheckedExist = True
                        Exit For
                    End If
                Next
                If Not vCheckedExist Then
                    results.Add(vCurrentPrinter)
                End If
            End While


            dr.Close()

        Catch ex As Exception
            ' As in getPrinterSetting, an error discards any printers already collected and
            ' returns an empty list.
            results = New List(Of printerInfo)
            displayError(ex, defineVariable.errorType.sql, True, "", True)
        Finally
            If previousConState = ConnectionState.Closed Then con.Close()
        End Try

        Return results
    End Function

#End Region
End Class

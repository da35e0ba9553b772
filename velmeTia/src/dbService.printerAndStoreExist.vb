' Writes printer settings rows and checks for store rows in a restaurant POS database through a
' provider-neutral DbProviderFactory connection. Each method opens its own connection from
' DBfactory with rstConString and builds SQL text that uses positional ? markers. It adds
' parameters through cmdParameterAdd in the same order as those markers, and runs
' qualifyParameterDBCommand just before execution. Failures are passed to displayError as SQL
' errors and yield False. The connection is closed in Finally only if it was closed beforehand.
Imports System.Text
Imports System.Data.Common

Partial Public Class dbService
#Region "01 System Setting"

#Region "Printer"
    ''' <summary>
    ''' Updates the printer row whose ID equals vID with every field of initPrinterInfo, and stamps
    ''' lastUpdateTime with getServerTime.
    ''' </summary>
    Public Function updateSinglePrinter(ByVal initPrinterInfo As printerInfo) As Boolean
        Dim sb As New StringBuilder()
        Dim con As DbConnection = DBfactory.CreateConnection()
        Dim cmd As DbCommand

        con.ConnectionString = rstConString
        cmd = con.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = con

        ' The ? markers are positional, so each cmdParameterAdd call below must follow the column
        ' order of this SET list, with ID last to fill the WHERE marker.
        sb.Append("UPDATE [restaurantPos].[dbo].[printer]")
        sb.Append(" SET [deviceName] = ?,[description] = ?,[printerIndex] = ?,[ip] = ? ,[language] = ?, [shrinkX] = ?")
        sb.Append(" ,[isDeliveryPrintKitchen] = ?,[isPickUpPrintKitchen] = ?,[isStayPrintKitchen] = ?,[isToGoPrintKitchen] = ?,[isDineInPrintKitchen] = ?,[isBarInPrintKitchen] = ?,[isColor] = ?,[intFontSize] = ?,[xmlNote]=? ,[lastUpdateTime] = ?")
        sb.Append(" WHERE  [ID] = ?")
        cmdParameterAdd("@deviceName", DbType.String, initPrinterInfo.vDeviceName, cmd)
        cmdParameterAdd("@description", DbType.String, initPrinterInfo.vDescription, cmd)
        cmdParameterAdd("@printerIndex", DbType.Int32, initPrinterInfo.vIndex, cmd)
        cmdParameterAdd("@ip", DbType.String, initPrinterInfo.vIp, cmd)
        cmdParameterAdd("@language", DbType.Int32, initPrinterInfo.vLanguage, cmd)
        cmdParameterAdd("@shrinkX", DbType.Int32, initPrinterInfo.vShrinkX, cmd)
        cmdParameterAdd("@isDeliveryPrintKitchen", DbType.Boolean, initPrinterInfo.vIsDeliveryPrintKitchen, cmd)
        cmdParameterAdd("@isPickUpPrintKitchen", DbType.Boolean, initPrinterInfo.vIsPickUpPrintKitchen, cmd)
        cmdParameterAdd("@isStayPrintKitchen", DbType.Boolean, initPrinterInfo.vIsStayPrintKitchen, cmd)
        cmdParameterAdd("@isToGoPrintKitchen", DbType.Boolean, initPrinterInfo.vIsToGoPrintKitchen, cmd)
        cmdParameterAdd("@isDineInPrintKitchen", DbType.Boolean, initPrinterInfo.vIsDineInPrintKitchen, cmd)
        cmdParameterAdd("@isBarInPrintKitchen", DbType.Boolean, initPrinterInfo.vIsBarInPrintKitchen, cmd)
        cmdParameterAdd("@isColor", DbType.Boolean, initPrinterInfo.vIsColor, cmd)
        cmdParameterAdd("@intFontSize", DbType.Int32, initPrinterInfo.vIntFontSize, cmd)
        cmdParameterAdd("@xmlNote", DbType.String, initPrinterInfo.vXmlNote, cmd)
        ' The timestamp is taken here, when the command is built, not when it executes.
        cmdParameterAdd("@lastUpdateTime", DbType.DateTime, getServerTime, cmd)
        ' ID is bound as a string even though the other keys are numeric, so it must match the
        ' column's text form.
        cmdParameterAdd("@ID", DbType.String, initPrinterInfo.vID, cmd)

        cmd.CommandText = sb.ToString()
        ' The state is saved before opening so that Finally closes only a connection this method
        ' opened; a fresh connection starts Closed, so it is always closed here.
        Dim tmpConState As ConnectionState = con.State
        Try
            If con.State = ConnectionState.Closed Then
                con.Open()
            End If
            qualifyParameterDBCommand(cmd)
            ' Exactly one affected row counts as success; a missing ID (0 rows) or duplicate IDs
            ' (2 or more rows) both return False.
            If cmd.ExecuteNonQuery() = 1 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            displayError(ex, errorType.sql)
            Return False
        Finally
            If tmpConState = ConnectionState.Closed Then
                con.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Inserts a new printer row from initPrinterInfo; isShowMsgWindow is passed to displayError to
    ''' control whether an error message window is shown.
    ''' </summary>
    Public Function addNewSinglePrinter(ByVal initPrinterInfo As printerInfo, Optional ByVal isShowMsgWindow As Boolean = True) As Boolean
        Dim sb As New StringBuilder()
        Dim con As DbConnection = DBfactory.CreateConnection()
        Dim cmd As DbCommand

        con.ConnectionString = rstConString
        cmd = con.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = con

        sb.Append("INSERT INTO [restaurantPos].[dbo].[printer]")
        sb.Append("([ID],[deviceName],[description],[printerIndex],[ip],[language],[shrinkX]")
        sb.Append(",[isDeliveryPrintKitchen],[isPickUpPrintKitchen],[isStayPrintKitchen],[isToGoPrintKitchen],[isDineInPrintKitchen],[isBarInPrintKitchen],[isColor],[intFontSize],[xmlNote],[lastUpdateTime]")
        sb.Append(")")
        ' There are seventeen markers, one per listed column, matched by position to the seventeen
        ' parameters added below starting with ID.
        sb.Append("VALUES(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")
        cmdParameterAdd("@ID", DbType.String, initPrinterInfo.vID, cmd)
        cmdParameterAdd("@deviceName", DbType.String, initPrinterInfo.vDeviceName, cmd)
        cmdParameterAdd("@description", DbType.String, initPrinterInfo.vDescription, cmd)
        cmdParameterAdd("@printerIndex", DbType.Int32, initPrinterInfo.vIndex, cmd)
        cmdParameterAdd("@ip", DbType.String, initPrinterInfo.vIp, cmd)
        cmdParameterAdd("@language", DbType.Int32, initPrinterInfo.vLanguage, cmd)
        cmdParameterAdd("@shrinkX", DbType.Int32, initPrinterInfo.vShrinkX, cmd)
        cmdParameterAdd("@isDeliveryPrintKitchen", DbType.Boolean, initPrinterInfo.vIsDeliveryPrintKitchen, cmd)
        cmdParameterAdd("@isPickUpPrintKitchen", DbType.Boolean, initPrinterInfo.vIsPickUpPrintKitchen, cmd)
        cmdParameterAdd("@isStayPrintKitchen", DbType.Boolean, initPrinterInfo.vIsStayPrintKitchen, cmd)
        cmdParameterAdd("@isToGoPrintKitchen", DbType.Boolean, initPrinterInfo.vIsToGoPrintKitchen, cmd)
        cmdParameterAdd("@isDineInPrintKitchen", DbType.Boolean, initPrinterInfo.vIsDineInPrintKitchen, cmd)
        cmdParameterAdd("@isBarInPrintKitchen", DbType.Boolean, initPrinterInfo.vIsBarInPrintKitchen, cmd)
        cmdParameterAdd("@isColor", DbType.Boolean, initPrinterInfo.vIsColor, cmd)
        cmdParameterAdd("@intFontSize", DbType.Int32, initPrinterInfo.vIntFontSize, cmd)
        cmdParameterAdd("@xmlNote", DbType.String, initPrinterInfo.vXmlNote, cmd)
        cmdParameterAdd("@lastUpdateTime", DbType.DateTime, getServerTime, cmd)

        cmd.CommandText = sb.ToString()
        Dim tmpConState As ConnectionState = con.State
        Try
            If con.State = ConnectionState.Closed Then
                con.Open()
            End If
            qualifyParameterDBCommand(cmd)
            ' Returns True only when the insert reports one affected row.
            If cmd.ExecuteNonQuery() = 1 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' No Return here, so after an error the function falls through and returns the Boolean
            ' default, False.
            displayError(ex, errorType.sql, isShowMsgWindow)
        Finally
            If tmpConState = ConnectionState.Closed Then
                con.Close()
            End If
        End Try
    End Function

#End Region '   Printer

#Region "Check Exist Sub"
    ''' <summary>
    ''' Reports whether a storeInfo row with the given ID exists, optionally narrowed by storeID. An
    ''' empty initStoreID leaves the storeID filter off.
    ''' </summary>
    Public Function isStoreExistInDB(ByVal initID As String, Optional ByVal initStoreID As String = "") As Boolean
        Dim sb As New StringBuilder()
        Dim objStoreInfo As New storeInfo()
        Dim con As DbConnection = DBfactory.CreateConnection()
        Dim cmd As DbCommand
        Dim dReader As DbDataReader

        con.ConnectionString = rstConString
        cmd = con.CreateCommand
        cmd.CommandType = CommandType.Text
        cmd.Connection = con

        sb.Append("SELECT [storeName],[title],[addressNumber],[streetName],[address1]")
        sb.Append(",[address2],[zipCode],[phone1],[phone2],[fax1],[fax2]")
        sb.Append(",[openTime] ,[openHours],[city]")
        sb.Append(" FROM [restaurantPos].[dbo].[storeInfo]")
        sb.Append(" WHERE ID = ? ")
        cmdParameterAdd("@ID", DbType.String, initID, cmd)
        ' The storeID marker comes after the ID marker, so its parameter is added second to keep
        ' the positional order. For example, ("A1", "") gives one marker, and ("A1", "S2") gives
        ' two markers bound as A1 then S2.
        If initStoreID <> "" Then
            sb.Append(" and storeID = ? ")
            cmdParameterAdd("@storeID", DbType.String, initStoreID, cmd)
        End If
        cmd.CommandText = sb.ToString()
        Dim tmpConState As ConnectionState = con.State
        Try
            If con.State = ConnectionState.Closed Then
                con.Open()
            End If
            qualifyParameterDBCommand(cmd)
            ' The selected columns are not read; only whether any row comes back matters.
            dReader = cmd.ExecuteReader(CommandBehavior.Default)
            ' The function's return value starts as False and becomes True on the first row read,
            ' so zero rows returns False. Several matching rows still return True.
            While dReader.Read
                'check exist
                isStoreExistInDB = True
            End While
            dReader.Close()
        Catch ex As Exception
            ' A query failure is treated as not found, after the error is shown.
            isStoreExistInDB = False
            displayError(ex, errorType.sql)
        Finally
            If tmpConState = ConnectionState.Closed Then
                con.Close()
            End If
        End Try
    End Function
#End Region

#End Region '01 System Setting

End Class

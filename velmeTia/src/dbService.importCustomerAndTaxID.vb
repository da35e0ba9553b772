' Imports customer records from an external file into the customer database, and provides lookup,
' insert, update and existence checks for tax IDs plus insert and update for inventory items. Each
' method creates its own connection from DBfactory and fills a text command. It calls
' qualifyParameterDBCommand after opening and just before executing. In Finally it closes the
' connection only if that connection was closed when the method started. The customer import
' chooses a Jet OLE DB connection string and source table from the file extension, maps each row
' to a customerInfo for that source type, hands the result to addCustomerDb and registers its
' street name. Exceptions are caught and passed to displayError, and the method then returns
' False, a default object, an empty list or the import summary.
Imports System.Data.Common
Imports velmeTia.posLinkModels
Imports System.Text
Partial Public Class dbService

    ''' <summary>
    ''' Reads every row of a .dbf, .mdb or, by default, Excel source and converts each one into a
    ''' customerInfo keyed by its formatted phone number plus extension. It returns a text summary
    ''' of how many rows were tried, added and rejected. Rows that end up with no customer ID are
    ''' skipped and not counted.
    ''' </summary>
    Public Function importCustomerTemplateToCustomerDB(ByVal initfileName As String) As String
        Dim errorString As String = "Error List:" & vbCrLf
        Dim result As String

        ' The default connection treats the file as an Excel 8.0 workbook and reads sheet
        ' customer$. It is replaced below only when the name contains .dbf or .mdb, so any other
        ' name stays on the Excel path.
        Dim conStr As String = "Provider=Microsoft.Jet.OLEDB.4.0;data source=" + initfileName + ";Extended Properties=Excel 8.0;"
        Dim dirPath As String = ""
        Dim dbfName As String = ""
        Dim dbType As Integer = 0
        ' These temporaries live outside the row loop and are shared by all rows, so each branch
        ' that uses them resets them before building a row's comment.
        Dim tmpKitchenRemark As String = ""
        Dim tmpRemark As String = ""
        Dim tmpCC As String = ""
        Dim tmpCCExpDate As String = ""
        Dim tmpNewCustomer As String = ""
        If initfileName.Contains(".dbf") Then
            ' For dBASE, Jet's data source is the folder and the table is the file name without
            ' its extension. Example: C:\data\cust.dbf gives dirPath C:\data (7 chars), start 8
            ' and length 16 - 7 - 5 = 4, so the table is cust; the 5 covers the backslash and
            ' .dbf.
            dirPath = initfileName.Substring(0, initfileName.LastIndexOf("\"))
            dbfName = initfileName.Substring(initfileName.LastIndexOf("\") + 1, initfileName.Length - dirPath.Length - 5)
            conStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + dirPath + ";Extended Properties=dBASE IV;"
            dbType = 1
        ElseIf initfileName.Contains(".mdb") Then
            conStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & initfileName
            dbType = 2
        End If


        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = conStr
        Dim sqlCommand As DbCommand = sqlConn.CreateCommand
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConn


        ' These counters only count rows that reach addCustomerDb, that is, rows with a non-empty
        ' customer ID.
        Dim totalTryImport As Int64 = 0
        Dim importError As Int64 = 0
        Dim importSuccess As Int64 = 0
        Dim tmpPhoneNoExtension As String = ""
        If dbType = 1 Then
            ' Closing brackets are removed from the file name before it is placed inside the
            ' bracketed table identifier.
            sqlCommand.CommandText = "SELECT * FROM [" + dbfName.Replace("]", "") + "]"
        ElseIf dbType = 2 Then
            sqlCommand.CommandText = "SELECT * FROM CustomerFiles"
        Else
            sqlCommand.CommandText = "SELECT * FROM [customer$]"
        End If

        ' The state is captured before opening, so Finally closes only a connection that this
        ' method opened.
        Dim dbState As ConnectionState = sqlConn.State

        Try
            If dbState = ConnectionState.Closed Then sqlConn.Open()
            Call qualifyParameterDBCommand(sqlCommand)
            Dim dr As DbDataReader = sqlCommand.ExecuteReader()

            ' Each row gets its own customerInfo. The Try just inside the With block swallows any
            ' mapping error, so a row that fails partway still goes on to the ID check with
            ' whatever fields were already set.
            While dr.Read()
                Dim newcustomer As New customerInfo

                With newcustomer
                    Try
                        ' Column names differ per source: dBASE uses name/houseNum/phone, the
                        ' Access CustomerFiles table uses
                        ' CustomerName/DeliveryAddress/PhoneNumber, and the Excel sheet uses
                        ' firstName/lastName/phoneNo plus optional columns that are each read in
                        ' their own Try.
                        If dbType = 1 Then
                            .vFirstName = dr("name").ToString
                            .vStreetNumber = dr("houseNum").ToString
                            .vStreetName = dr("streetName").ToString
                            .vAptNo = dr("apartment").ToString
                            .vCity = dr("city").ToString
                            .vState = dr("state").ToString
                            .vZip = dr("zip").ToString
                            .vPhoneNo = getOnlyNumeric(dr("phone").ToString.Trim)
                            ' Ten characters become 3-3-4 with dashes, for example 5551234567
                            ' becomes 555-123-4567; the second insert is at 7 because it counts
                            ' the first dash. Longer values keep the first ten as the number and
                            ' the rest as the extension, so 5551234567123 gives 555-123-4567 and
                            ' extension 123. Shorter values are kept as they are, without dashes.
                            If .vPhoneNo.Length = 10 Then
                                .vPhoneNo = .vPhoneNo.Insert(3, "-").Insert(7, "-")
                            ElseIf .vPhoneNo.Length > 10 Then
                                tmpNewCustomer = .vPhoneNo
                                .vPhoneNo = tmpNewCustomer.Substring(0, 10)
                                .vPhoneNo = .vPhoneNo.Insert(3, "-").Insert(7, "-")
                                .vPhoneNoExtension = tmpNewCustomer.Substring(10, tmpNewCustomer.Length - 10).Trim
                            End If
                        ElseIf dbType = 2 Then
                            Try
                                .vBussinessName = dr("CompanyName").ToString
                            Catch ex As Exception

                            End Try
                            ' Access rows carry no last name, city or state, so these are set to
                            ' empty strings.
                            .vFirstName = dr("CustomerName").ToString
                            .vLastName = ""
                            tmpCC = dr("DeliveryAddress").ToString
                            Try

                                ' DeliveryAddress holds the street and the apartment separated by
                                ' a semicolon. For example, 12 Main St;4B gives address 12 Main St
                                ' and apartment 4B. setStreeNumberAndStreetName is passed the
                                ' address and both street fields.
                                Dim arrAddress() As String = tmpCC.Split(";"c)
                                .vAddress = arrAddress(0)


                                setStreeNumberAndStreetName(.vAddress, .vStreetNumber, .vStreetName)

                                If arrAddress.Count >= 2 Then
                                    ' Only the second semicolon-separated part is used as the
                                    ' apartment; any further parts are ignored.
                                    .vAptNo = arrAddress(1).Trim
                                Else
                                    .vAptNo = ""
                                End If
                            Catch ex As Exception

                            End Try
                            .vAddress = ""

                            ' From here on vAddress holds DeliveryRemarks. The space-split
                            ' fallback after the branches would parse this value if both street
                            ' fields are still empty.
                            .vAddress = dr("DeliveryRemarks").ToString
                            .vCity = ""
                            .vState = ""
                            .vZip = dr("ZipCode").ToString
                            .vPhoneNo = getOnlyNumeric(dr("PhoneNumber").ToString.Trim)
                            If .vPhoneNo.Length = 10 Then
                                .vPhoneNo = .vPhoneNo.Insert(3, "-").Insert(7, "-")
                            ElseIf .vPhoneNo.Length > 10 Then
                                tmpNewCustomer = .vPhoneNo
                                .vPhoneNo = tmpNewCustomer.Substring(0, 10)
                                .vPhoneNo = .vPhoneNo.Insert(3, "-").Insert(7, "-")
                                .vPhoneNoExtension = tmpNewCustomer.Substring(10, tmpNewCustomer.Length - 10).Trim
                            End If
                            Try
                                ' Turns a Nothing extension into an empty string for phones of ten
                                ' or fewer characters, where no extension was split off.
                                .vPhoneNoExtension = If(.vPhoneNoExtension, "")
                            Catch ex As Exception

                            End Try
                            .vComment = dr("CustomerNotes").ToString
                            tmpCCExpDate = ""
                            tmpRemark = ""
                            tmpCC = ""
                            tmpKitchenRemark = ""
                            ' Notes that isPossibleCreditCardNumber accepts are treated as card
                            ' data. If they contain a carriage return, the text after the first
                            ' one becomes the card value, and Trim strips the line feed that
                            ' follows the split. Otherwise the whole note is used. Notes it
                            ' rejects become the kitchen remark.
                            If isPossibleCreditCardNumber(.vComment) Then
                                ' vbCr(0) is the carriage-return character itself, which gives
                                ' Split a Char separator.
                                Dim tmpArrCC() As String = .vComment.Split(vbCr(0))

                                If tmpArrCC.Count >= 2 Then
                                    tmpCC = tmpArrCC(1).Trim.Replace(vbCrLf, "")
                                Else
                                    tmpCC = .vComment
                                End If
                            Else
                                tmpKitchenRemark = .vComment
                            End If
                            ' The comment is cleared first, so if Encrypt throws it stays empty
                            ' instead of keeping the raw notes.
                            .vComment = ""
                            Try
                                ' The comment is stored as tagged fields: Remark1, the encrypted
                                ' cc, the encrypted ccExpDate and kitchenRemark. For Access rows
                                ' Remark1 and the expiry are always empty strings.
                                .vComment = "<Remark1>" & tmpRemark & "</Remark1>" & "<cc>" & mySecurity.Encrypt(tmpCC) & "</cc>" &
                                "<ccExpDate>" & mySecurity.Encrypt(tmpCCExpDate) & "</ccExpDate>" & "<kitchenRemark>" & tmpKitchenRemark & "</kitchenRemark>"
                            Catch ex As Exception

                            End Try
                            Try
                                .vEmail = dr("EmailAddress").ToString
                            Catch ex As Exception

                            End Try
                            Try
                                ' CDate throws on text that isn't a date, and the catch leaves the
                                ' field at its default value.
                                .vFirstComingDate = CDate(dr("CustomerSinceDate").ToString)
                            Catch ex As Exception

                            End Try
                            Try
                                .vLastShowingUpDate = CDate(dr("LastOrderDate").ToString)
                            Catch ex As Exception

                            End Try
                        Else

                            ' In the Excel branch, businessName, phoneNoExtension, remark, the
                            ' card columns, email, firstComingDate and numOfComing are optional. A
                            ' missing column or a bad value skips only that field.
                            Try
                                .vBussinessName = dr("businessName").ToString
                            Catch ex As Exception

                            End Try

                            .vFirstName = dr("firstName").ToString
                            .vLastName = dr("lastName").ToString
                            .vStreetNumber = dr("streetNumber").ToString
                            .vStreetName = dr("streetName").ToString
                            .vAptNo = dr("apartmentNo").ToString
                            .vAddress = dr("address").ToString
                            .vCity = dr("city").ToString
                            .vState = dr("state").ToString
                            .vZip = dr("zip").ToString
                            .vPhoneNo = getOnlyNumeric(dr("phoneNo").ToString.Trim)
                            If .vPhoneNo.Length = 10 Then
                                .vPhoneNo = .vPhoneNo.Insert(3, "-").Insert(7, "-")
                            ElseIf .vPhoneNo.Length > 10 Then
                                tmpNewCustomer = .vPhoneNo
                                .vPhoneNo = tmpNewCustomer.Substring(0, 10)
                                .vPhoneNo = .vPhoneNo.Insert(3, "-").Insert(7, "-")
                                .vPhoneNoExtension = tmpNewCustomer.Substring(10, tmpNewCustomer.Length - 10).Trim
                            End If

                            Try
                                ' When a phoneNoExtension column exists, it replaces any extension
                                ' split off the phone above, even if the cell is empty.
                                .vPhoneNoExtension = dr("phoneNoExtension").ToString

                            Catch ex As Exception

                            End Try

                            ' These are reset for each row, so a missing column can't carry the
                            ' previous row's value into this row's comment.
                            tmpCCExpDate = ""
                            tmpRemark = ""
                            tmpCC = ""
                            tmpKitchenRemark = ""
                            Try
                                tmpRemark = dr("remark").ToString
                            Catch ex As Exception

                            End Try

                            Try
                                tmpCC = dr("creditCardNumber").ToString
                            Catch ex As Exception

                            End Try
                            Try
                                tmpCCExpDate = dr("creditCardExpireDate").ToString
                            Catch ex As Exception

                            End Try

                            Try
                                tmpKitchenRemark = dr("kitchenRemark").ToString
                            Catch ex As Exception

                            End Try
                            Try
                                ' Unlike the Access branch, vComment is not cleared first, so if
                                ' Encrypt throws it keeps its earlier value.
                                .vComment = "<Remark1>" & tmpRemark & "</Remark1>" & "<cc>" & mySecurity.Encrypt(tmpCC) & "</cc>" &
                                "<ccExpDate>" & mySecurity.Encrypt(tmpCCExpDate) & "</ccExpDate>" & "<kitchenRemark>" & tmpKitchenRemark & "</kitchenRemark>"
                            Catch ex As Exception

                            End Try


                            Try
                                .vEmail = dr("email").ToString
                            Catch ex As Exception

                            End Try
                            Try
                                .vFirstComingDate = CDate(dr("firstComingDate").ToString)
                            Catch ex As Exception

                            End Try
                            Try
                                ' CDbl throws on empty or non-numeric text, so a blank numOfComing
                                ' cell leaves the count at its default.
                                .vNumOfComing = CDbl(dr("numOfComing").ToString)
                            Catch ex As Exception

                            End Try
                        End If

                        ' The ID is the phone followed by the extension, so 555-123-4567 and 123
                        ' give 555-123-4567123. An empty phone and extension give an empty ID, and
                        ' that row is skipped below.
                        .vCustomerID = .vPhoneNo & .vPhoneNoExtension
                        ' When no street parts were found, vAddress is split at its first space:
                        ' 12 Main St gives 12 and Main St, and the address is cleared. With no
                        ' space, IndexOf returns -1, Substring throws, and both street fields are
                        ' reset to empty.
                        If .vStreetNumber = "" And .vStreetName = "" AndAlso .vAddress.Length > 0 Then
                            Try
                                .vStreetNumber = .vAddress.Substring(0, .vAddress.IndexOf(" "))
                                .vStreetName = .vAddress.Substring(.vAddress.IndexOf(" "), .vAddress.Length - .vAddress.IndexOf(" ")).Trim
                                .vAddress = ""
                            Catch ex As Exception
                                .vStreetNumber = ""
                                .vStreetName = ""
                            End Try
                        End If
                        Try
                            ' When the source has an address1 column, it overwrites vAddress. When
                            ' it doesn't, the lookup throws and vAddress keeps its earlier value.
                            .vAddress = dr("address1").ToString
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception

                    End Try
                End With

                If newcustomer.vCustomerID = "" Then Continue While
                totalTryImport += 1
                ' addCustomerDb is called with False as its second argument, and its Boolean
                ' result alone decides whether the success or the error counter goes up.
                If addCustomerDb(newcustomer, False) = False Then
                    importError += 1
                Else
                    importSuccess += 1
                End If
                ' The street name is registered whether or not the customer insert succeeded.
                If isExistStreetName(newcustomer.vStreetName) = False Then
                    addStreetName(newcustomer.vStreetName)
                End If
            End While
            dr.Close()

        Catch ex As Exception
            ' A failure while opening the source or reading rows ends the loop. Rows already added
            ' stay in the database, and the counts so far are still returned.
            Call displayError(ex, errorType.application, True, ex.Message, True)
        Finally
            If dbState = ConnectionState.Closed Then sqlConn.Close()
        End Try
        ' For example, 5 rows with an ID and 4 accepted give Total Try Import: 5, Succes Import:4
        ' and Error Import: 1, each on its own line and followed by errorString.
        result = "Total Try Import: " & totalTryImport & vbCrLf &
        "Succes Import:" & importSuccess & vbCrLf &
        "Error Import: " & importError & vbCrLf & errorString

        Return result
    End Function

    ''' <summary>
    ''' Returns the taxID row matching initTaxID. If none matches or the query fails, it returns a
    ''' default taxID, and if several rows match, the last one read wins. initIsShowMsg only
    ''' controls whether the SQL error is shown.
    ''' </summary>
    Public Function getSingleTaxID(ByVal initTaxID As String, Optional initIsShowMsg As Boolean = True) As taxID

        Dim stb As New StringBuilder
        Dim result As New taxID

        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = rstConString
        Dim sqlCommand As DbCommand = sqlConn.CreateCommand
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConn

        ' The single ? marker is filled by the one parameter added below.
        stb.Append("SELECT * FROM [restaurantPos].[dbo].[taxID] where taxID = ? ")

        sqlCommand.CommandText = stb.ToString

        Call cmdParameterAdd("@taxID", DbType.String, initTaxID, sqlCommand)

        Dim dbState As ConnectionState = sqlConn.State

        Try
            If dbState = ConnectionState.Closed Then sqlConn.Open()
            Call qualifyParameterDBCommand(sqlCommand)
            Dim dr As DbDataReader = sqlCommand.ExecuteReader()

            While dr.Read()
                result = New taxID
                With result
                    .vTaxID = dr("taxID").ToString
                    .vTaxRate = valDB(dr("taxRate"), 0)
                    .vStoreID = dr("storeID").ToString
                    Try
                        ' CDate throws on DBNull or a non-date value, which leaves vLastUpdateTime
                        ' at its default instead of failing the whole lookup.
                        .vLastUpdateTime = CDate(dr("lastUpdateTime"))
                    Catch ex As Exception

                    End Try

                End With
            End While
            dr.Close()

        Catch ex As Exception
            result = New taxID
            Call displayError(ex, errorType.sql, initIsShowMsg, "", True)
        Finally
            If dbState = ConnectionState.Closed Then sqlConn.Close()
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns one taxID per table row, in the order the rows are read. On any error the partly
    ''' filled list is dropped and an empty list is returned, so an empty result can mean an empty
    ''' table or a failure.
    ''' </summary>
    Public Function getAllTaxID() As List(Of taxID)

        Dim stb As New StringBuilder
        Dim card As New taxID
        Dim result As New List(Of taxID)
        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = rstConString
        Dim sqlCommand As DbCommand = sqlConn.CreateCommand
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConn

        stb.Append("SELECT * FROM [restaurantPos].[dbo].[taxID]")

        sqlCommand.CommandText = stb.ToString


        Dim dbState As ConnectionState = sqlConn.State

        Try
            If dbState = ConnectionState.Closed Then sqlConn.Open()
            Call qualifyParameterDBCommand(sqlCommand)
            Dim dr As DbDataReader = sqlCommand.ExecuteReader()

            While dr.Read()
                card = New taxID
                With card
                    .vTaxID = dr("taxID").ToString
                    .vTaxRate = valDB(dr("taxRate"), 0)
                    .vStoreID = dr("storeID").ToString
                    Try
                        .vLastUpdateTime = CDate(dr("lastUpdateTime"))
                    Catch ex As Exception

                    End Try

                End With
                result.Add(card)
            End While
            dr.Close()

        Catch ex As Exception
            result = New List(Of taxID)
            Call displayError(ex, errorType.sql, True, "", True)
        Finally
            If dbState = ConnectionState.Closed Then sqlConn.Close()
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Inserts one tax ID and returns True only when exactly one row is affected. Any exception is
    ''' shown through displayError and returns False.
    ''' </summary>
    Public Function addNewTaxID(ByVal initTaxID As taxID) As Boolean

        Dim stb As New StringBuilder

        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = rstConString
        Dim sqlCommand As DbCommand = sqlConn.CreateCommand
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConn

        stb.Append("INSERT INTO [restaurantPos].[dbo].[taxID]")
        ' Parameters are added below in the same order as this column list and its ? markers.
        stb.Append("([taxID],[taxRate] ,[storeID],[lastUpdateTime]) VALUES (?,?,?,?)")

        With initTaxID
            Call cmdParameterAdd("@taxID", DbType.String, .vTaxID, sqlCommand)
            Call cmdParameterAdd("@taxRate", DbType.Double, .vTaxRate, sqlCommand)
            Call cmdParameterAdd("@storeID", DbType.String, .vStoreID, sqlCommand)
            ' lastUpdateTime is always set to the current local time, and the object's
            ' vLastUpdateTime is not used.
            Call cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Now, sqlCommand)
        End With

        sqlCommand.CommandText = stb.ToString

        Dim dbState As ConnectionState = sqlConn.State

        Try
            If dbState = ConnectionState.Closed Then sqlConn.Open()
            Call qualifyParameterDBCommand(sqlCommand)
            If sqlCommand.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Call displayError(ex, errorType.sql, True, "", True)
            Return False
        Finally
            If dbState = ConnectionState.Closed Then sqlConn.Close()
        End Try

    End Function

    ''' <summary>
    ''' Updates the rate, store and timestamp of an existing tax ID. It returns False both when no
    ''' row matches (zero affected) and when an exception occurs.
    ''' </summary>
    Public Function updateTaxID(ByVal initTaxID As taxID) As Boolean

        Dim stb As New StringBuilder

        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = rstConString
        Dim sqlCommand As DbCommand = sqlConn.CreateCommand
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConn

        stb.Append("UPDATE [restaurantPos].[dbo].[taxID]")
        stb.Append(" SET [taxRate] = ?,[storeID] = ?,[lastUpdateTime] = ? WHERE taxID= ?")

        With initTaxID

            ' Parameters follow the ? order of the statement, so the taxID for the WHERE clause is
            ' added last. Reorder them together with the SQL.
            Call cmdParameterAdd("@taxRate", DbType.Double, .vTaxRate, sqlCommand)
            Call cmdParameterAdd("@storeID", DbType.String, .vStoreID, sqlCommand)
            Call cmdParameterAdd("@lastUpdateTime", DbType.DateTime, Now, sqlCommand)
            Call cmdParameterAdd("@taxID", DbType.String, .vTaxID, sqlCommand)
        End With

        sqlCommand.CommandText = stb.ToString

        Dim dbState As ConnectionState = sqlConn.State

        Try
            If dbState = ConnectionState.Closed Then sqlConn.Open()
            Call qualifyParameterDBCommand(sqlCommand)
            If sqlCommand.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Call displayError(ex, errorType.sql, True, "", True)
            Return False
        Finally
            If dbState = ConnectionState.Closed Then sqlConn.Close()
        End Try

    End Function

    ''' <summary>
    ''' Returns True when at least one taxID row has this ID. It returns False when none does, or
    ''' when the query fails, in which case the error is also shown.
    ''' </summary>
    Public Function isExistTaxID(ByVal initTaxID As String) As Boolean

        Dim result As Boolean
        Dim stb As New StringBuilder
        Dim initCardINfo As New taxID
        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = rstConString
        Dim sqlCommand As DbCommand = sqlConn.CreateCommand
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConn

        stb.Append("SELECT * FROM [restaurantPos].[dbo].[taxID] where taxID = ? ")

        sqlCommand.CommandText = stb.ToString

        Call cmdParameterAdd("@taxID", DbType.String, initTaxID, sqlCommand)

        Dim dbState As ConnectionState = sqlConn.State

        Try
            If dbState = ConnectionState.Closed Then sqlConn.Open()
            Call qualifyParameterDBCommand(sqlCommand)
            Dim dr As DbDataReader = sqlCommand.ExecuteReader()

            While dr.Read()
                initCardINfo = New taxID
                result = True
            End While
            dr.Close()

        Catch ex As Exception

            result = False
            Call displayError(ex, errorType.sql, True, "", True)
        Finally
            If dbState = ConnectionState.Closed Then sqlConn.Close()
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns True when at least one menuDish row uses this tax ID; TOP 1 limits the read to a
    ''' single row. On error it returns False after the error is shown.
    ''' </summary>
    Public Function isTaxIDExistInDish(ByVal initTaxID As String) As Boolean

        Dim result As Boolean
        Dim stb As New StringBuilder
        Dim initCardINfo As New taxID
        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = rstConString
        Dim sqlCommand As DbCommand = sqlConn.CreateCommand
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConn

        stb.Append("SELECT Top 1 [taxID] FROM [restaurantPos].[dbo].[menuDish] where taxID = ?")

        sqlCommand.CommandText = stb.ToString

        Call cmdParameterAdd("@taxID", DbType.String, initTaxID, sqlCommand)

        Dim dbState As ConnectionState = sqlConn.State

        Try
            If dbState = ConnectionState.Closed Then sqlConn.Open()
            Call qualifyParameterDBCommand(sqlCommand)
            Dim dr As DbDataReader = sqlCommand.ExecuteReader()

            While dr.Read()
                result = True
            End While
            dr.Close()

        Catch ex As Exception

            result = False
            Call displayError(ex, errorType.sql, True, "", True)
        Finally
            If dbState = ConnectionState.Closed Then sqlConn.Close()
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Inserts an inventory item into the inventory database through invConString rather than
    ''' rstConString. It returns True only when exactly one row is inserted.
    ''' </summary>
    Public Function addNewInventoryItem(ByVal initInventoryItem As inventoryItem) As Boolean

        Dim stb As New StringBuilder

        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = invConString
        Dim sqlCommand As DbCommand = sqlConn.CreateCommand
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConn

        stb.Append("INSERT INTO [inventoryPos].[dbo].[inventoryItem]")
        stb.Append("  ([itemID],[barCode],[description],[inStock],[reCall],[cost])")
        stb.Append(" VALUES (?,?,?,?,?,?)")

        With initInventoryItem
            Call cmdParameterAdd("@itemID", DbType.String, .vItemID, sqlCommand)
            Call cmdParameterAdd("@barCode", DbType.String, .vBarCode, sqlCommand)
            Call cmdParameterAdd("@description", DbType.String, .vDescription, sqlCommand)
            Call cmdParameterAdd("@inStock", DbType.Double, .vInStock, sqlCommand)

            Call cmdParameterAdd("@reCall", DbType.Double, .vRecall, sqlCommand)
            Call cmdParameterAdd("@cost", DbType.Double, .vCost, sqlCommand)
        End With

        sqlCommand.CommandText = stb.ToString

        Dim dbState As ConnectionState = sqlConn.State

        Try
            If dbState = ConnectionState.Closed Then sqlConn.Open()
            Call qualifyParameterDBCommand(sqlCommand)
            If sqlCommand.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Call displayError(ex, errorType.sql, True, "", True)
            Return False
        Finally
            If dbState = ConnectionState.Closed Then sqlConn.Close()
        End Try

    End Function

    ''' <summary>
    ''' Updates barCode, description, reCall and cost for the item with this itemID and leaves
    ''' inStock untouched. itemID is bound last to match the WHERE marker. Returns False when no row
    ''' matches or when an exception occurs.
    ''' </summary>
    Public Function updateInventoryItem(ByVal initInventoryItem As inventoryItem) As Boolean
        Dim stb As New StringBuilder

        Dim sqlConn As DbConnection = DBfactory.CreateConnection
        sqlConn.ConnectionString = invConString
        Dim sqlCommand As DbCommand = sqlConn.CreateCommand
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = sqlConn

        stb.Append("UPDATE [inventoryPos].[dbo].[inventoryItem]")
        stb.Append(" SET [barCode] =? ,[description] = ?")
        stb.Append(",[reCall] = ? ,[cost] = ?")
        stb.Append(" where [itemID] = ?")
        With initInventoryItem
            Call cmdParameterAdd("@barCode", DbType.String, .vBarCode, sqlCommand)
            Call cmdParameterAdd("@description", DbType.String, .vDescription, sqlCommand)
            Call cmdParameterAdd("@reCall", DbType.Double, .vRecall, sqlCommand)
            Call cmdParameterAdd("@cost", DbType.Double, .vCost, sqlCommand)
            Call cmdParameterAdd("@itemID", DbType.String, .vItemID, sqlCommand)
        End With

        sqlCommand.CommandText = stb.ToString

        Dim dbState As ConnectionState = sqlConn.State

        Try
            If dbState = ConnectionState.Closed Then sqlConn.Open()
            Call qualifyParameterDBCommand(sqlCommand)
            If sqlCommand.ExecuteNonQuery = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Call displayError(ex, errorType.sql, True, "", True)
            Return False
        Finally
            If dbState = ConnectionState.Closed Then sqlConn.Close()
        End Try
    End Function

End Class

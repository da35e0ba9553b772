Imports System.Data.Common
Imports System.Text

Partial Public Class dbService


    ''' <summary>
    ''' Looks for the first entry in the list that matches the incoming transaction and has not been
    ''' matched yet. A match needs the same last four characters of vMaskAccount, the same
    ''' vAmountTotal and the same vApprovedNum. The transaction types must also agree, unless the
    ''' incoming transaction is tranTypeCreditAddTip, in which case any type of the list entry is
    ''' accepted. Both vMaskAccount values need at least four characters, or Substring throws.
    ''' </summary>
    Public Function isMatchCreditCreditTranForCardPoint(initListCardPointCreditCardTran As ArrayList, initCreditCardTransaction As creditCardTran) As Boolean
        ' The function result starts as False and stays False when the list is empty or nothing
        ' matches.
        isMatchCreditCreditTranForCardPoint = False
        For Each selectedCreditCardTran As creditCardTran In initListCardPointCreditCardTran
            ' The left group uses And, so all four comparisons are evaluated before AndAlso
            ' decides whether the type test runs.
            If (selectedCreditCardTran.vMaskAccount.Substring(selectedCreditCardTran.vMaskAccount.Length - 4) = initCreditCardTransaction.vMaskAccount.Substring(initCreditCardTransaction.vMaskAccount.Length - 4) _
                And selectedCreditCardTran.vAmountTotal = initCreditCardTransaction.vAmountTotal _
                And selectedCreditCardTran.vApprovedNum = initCreditCardTransaction.vApprovedNum _
                And selectedCreditCardTran.vIsFound = False) _
                AndAlso (selectedCreditCardTran.vTransactionType = initCreditCardTransaction.vTransactionType _
                Or initCreditCardTransaction.vTransactionType = tranTypeCreditAddTip) Then
                isMatchCreditCreditTranForCardPoint = True
                ' Flags the list entry as consumed, so a later call with the same list cannot pair
                ' a second transaction with it. The caller's list objects are changed in place.
                selectedCreditCardTran.vIsFound = True
                ' Only the first unmatched candidate is claimed; any other equal entries stay free
                ' for later calls.
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Reads rows from the worksheet named Sheet1 in the given workbook and inserts each one as a
    ''' new invIngredient. It returns a text report with the attempted, succeeded and failed counts,
    ''' followed by one error line per rejected row.
    ''' </summary>
    Public Function importIngredientTemplateToInvIngredient(ByVal initfileName As String) As String
        Dim strConnection As String
        Dim conWarehouse As DbConnection
        Dim sqlCommand As DbCommand
        Dim sqlReader As DbDataReader
        ' Collects one line per failed row; it is appended to the counts in the returned report.
        Dim errorString As String = "Error List:" & vbNewLine
        Dim totalRecord As Integer = 0
        Dim totalErrorRecord As Integer = 0
        Dim totalSuccessRecord As Integer = 0
        strConnection = "Provider=Microsoft.Jet.Db.4.0;data source=" & initfileName & ";Extended Properties=Excel 8.0;"


        conWarehouse = DBfactory.CreateConnection()
        conWarehouse.ConnectionString = strConnection
        sqlCommand = conWarehouse.CreateCommand()
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = conWarehouse

        ' Created up front so the per-row Catch can still read vID if building the first row
        ' throws.
        Dim selectedIngredient As invIngredient = New invIngredient
        sqlCommand.CommandText = "SELECT * FROM [Sheet1$]"
        Dim orgState As ConnectionState = conWarehouse.State
        Try


            ' The connection is only opened here if it was closed; orgState, taken just before,
            ' decides in Finally whether to close it again.
            If conWarehouse.State = ConnectionState.Closed Then
                Call conWarehouse.Open()
            End If
            qualifyParameterDBCommand(sqlCommand)

            sqlReader = sqlCommand.ExecuteReader(CommandBehavior.Default)
            While sqlReader.Read = True
                ' The outer per-row Try covers the columns read without their own Try: ID,
                ' category, name1, name2, quantityPerBox and inStock. If any of these is missing
                ' or cannot be converted, the whole row is rejected. The other columns are
                ' optional: a failure there leaves the property at its default.
                Try
                    selectedIngredient = New invIngredient
                    With selectedIngredient
                        .vID = sqlReader.Item("ID").ToString
                        .vCategory = sqlReader.Item("category").ToString
                        .vName(0) = sqlReader.Item("name1").ToString
                        .vName(1) = sqlReader.Item("name2").ToString
                        ' Without a second name, the first name is used for both language slots.
                        If .vName(1) = "" Then .vName(1) = .vName(0)
                        .vQuantityPerBox = valDB(sqlReader.Item("quantityPerBox"), 0)
                        Try
                            .vUnitCost = valDB(sqlReader.Item("unitCost"), 0)
                        Catch ex As Exception
                        End Try
                        Try
                            .vUnitSellPrice = valDB(sqlReader.Item("unitSellPrice"), 0)
                        Catch ex As Exception
                        End Try
                        Try
                            .vMinQty = valDB(sqlReader.Item("minQty"), 0)
                        Catch ex As Exception
                        End Try
                        Try
                            .vUnitName = sqlReader.Item("unitName").ToString
                        Catch ex As Exception
                        End Try

                        Try
                            ' The raw cell value is assigned directly; if it is missing or cannot
                            ' be assigned, the import time is used instead.
                            .vLastUpdateTime = sqlReader.Item("lastUpdateTime")
                        Catch ex As Exception
                            .vLastUpdateTime = Date.Now
                        End Try

                        .vInStock = valDB(sqlReader.Item("inStock"), 0)
                        Try
                            .vMarkUpPercentageInStock = valDB(sqlReader.Item("markUpPercentageInStock"), 0)
                        Catch ex As Exception
                        End Try
                        Try
                            .vBoxUnitName = sqlReader.Item("boxUnitName").ToString
                        Catch ex As Exception
                        End Try
                        Try
                            .vCaseCost = valDB(sqlReader.Item("caseCost"), 0)
                        Catch ex As Exception
                        End Try
                        Try
                            .vRoundToCaseInt = valDB(sqlReader.Item("roundToCaseInt"), 0)
                        Catch ex As Exception
                        End Try
                        Try
                            .vStoreID = sqlReader.Item("storeID").ToString
                        Catch ex As Exception
                        End Try
                        ' Rows without an ID still get imported, under a freshly built ID with the
                        ' "i" prefix.
                        If .vID = "" Then .vID = buildNewID("i", "")
                    End With

                Catch ex As Exception
                    ' A row that failed to build counts both as tried and as failed. Its error
                    ' line uses whatever vID was read before the failure.
                    totalRecord += 1
                    totalErrorRecord += 1
                    errorString &= selectedIngredient.vID & "|" & ex.Message & vbNewLine
                    ' Clearing vID makes the check below skip the insert for this failed row.
                    selectedIngredient.vID = ""
                End Try

                ' Every row that built without error is counted as tried here, whatever happens
                ' next.
                If selectedIngredient.vID <> "" Then
                    totalRecord += 1
                    ' The existence check uses both the ID and the store, so the same ingredient
                    ' ID can be imported for a different store.
                    If isInvIngredientExist(selectedIngredient.vID, selectedIngredient.vStoreID) = False Then
                        ' A missing category is created on the fly, with its ID used as both of
                        ' its names, so the ingredient insert has a category to refer to.
                        If isExistIngredCategory(selectedIngredient.vCategory) = False Then
                            Dim newCategory As New category
                            newCategory.vCategoryID = selectedIngredient.vCategory
                            newCategory.vName(0) = newCategory.vCategoryID
                            newCategory.vName(1) = newCategory.vCategoryID
                            addNewIngredCategory(newCategory)
                        End If
                        If addNewInvIngredientItem(selectedIngredient) = False Then
                            totalErrorRecord += 1
                            errorString &= selectedIngredient.vID & "|" & selectedIngredient.vName(0) & "|" & selectedIngredient.vName(1) & " | categoryID=" & selectedIngredient.vCategory & vbNewLine
                        Else
                            totalSuccessRecord += 1
                        End If
                    Else
                        ' An ingredient that already exists is reported with the prefix "Existed="
                        ' and never overwritten.
                        totalErrorRecord += 1
                        errorString &= "Existed=" & selectedIngredient.vID & "|" & selectedIngredient.vName(0) & "|" & selectedIngredient.vName(1) & " | categoryID=" & selectedIngredient.vCategory & vbNewLine
                    End If
                End If
            End While
            sqlReader.Close()


        Catch ex As Exception
            ' A failure outside the per-row handling, such as opening the file or running the
            ' query, ends the import. Counts up to that point are kept and the message is
            ' appended.
            errorString &= "Import Error: " & ex.Message & vbNewLine
        Finally
            If orgState = ConnectionState.Closed Then conWarehouse.Close()
        End Try
        ' The report is built even after a fatal error, so the caller always gets the counts plus
        ' the error list.
        Return "Total Try Import: " & totalRecord & vbNewLine & "Succes Import:" & totalSuccessRecord & vbNewLine & "Error Import: " & totalErrorRecord & vbNewLine & errorString
    End Function
    ''' <summary>
    ''' Imports reward cards from Sheet1 of a workbook, or from a dBASE table when the path contains
    ''' ".dbf". For each new card it writes the card together with an "Issue" rewardTran that holds
    ''' the card's starting points. It returns the same style of count-and-error report as the
    ''' ingredient import.
    ''' </summary>
    Public Function importRewardTemplateToRewardDB(ByVal initfileName As String) As String
        Dim strConnection As String
        Dim conWarehouse As DbConnection
        Dim sqlCommand As DbCommand
        Dim sqlReader As DbDataReader
        Dim errorString As String = "Error List:" & vbNewLine
        Dim totalErrorRecord As Long = 0
        Dim totalRecord As Long = 0
        Dim totalSuccessRecord As Long = 0


        Dim dbfFolderPath As String = ""
        Dim dbfFileName As String = ""
        Dim isDBF As Boolean = False

        strConnection = "Provider=Microsoft.Jet.Db.4.0;data source=" & initfileName & ";Extended Properties=Excel 8.0;"

        ' For a dBASE file, the folder becomes the data source and the file name without its
        ' extension becomes the table name.
        If initfileName.Contains(".dbf") Then
            dbfFolderPath = initfileName.Substring(0, initfileName.LastIndexOf("\"))
            ' Worked example: for "C:\data\rewards.dbf" (19 characters) the folder is "C:\data" (7
            ' characters). The name starts after the last backslash, with length 19 - 7 - 5 = 7,
            ' giving "rewards". The 5 accounts for the backslash plus the four characters of
            ' ".dbf".
            dbfFileName = initfileName.Substring(initfileName.LastIndexOf("\") + 1, initfileName.Length - dbfFolderPath.Length - 5)
            strConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dbfFolderPath & ";Extended Properties=dBASE IV;"
            isDBF = True
        End If
        conWarehouse = DBfactory.CreateConnection()
        conWarehouse.ConnectionString = strConnection
        sqlCommand = conWarehouse.CreateCommand()
        sqlCommand.CommandType = CommandType.Text
        sqlCommand.Connection = conWarehouse

        Dim selectedReward As New reward
        Dim newRewardTran As New rewardTran


        If isDBF = True Then
            sqlCommand.CommandText = "SELECT * FROM " & dbfFileName
        Else
            sqlCommand.CommandText = "SELECT * FROM [Sheet1$]"
        End If

        Dim orgState As ConnectionState = conWarehouse.State
        Try

            If conWarehouse.State = ConnectionState.Closed Then
                Call conWarehouse.Open()
            End If
            qualifyParameterDBCommand(sqlCommand)
            sqlReader = sqlCommand.ExecuteReader(CommandBehavior.Default)
            While sqlReader.Read = True
                Try
                    selectedReward = New reward
                    With selectedReward
                        ' Any "#" characters are stripped from both IDs before they are used. A
                        ' blank ID gets a new one with the "r" prefix.
                        .vID = sqlReader.Item("ID").ToString.Replace("#", "")
                        If .vID = "" Then .vID = buildNewID("r", "")
                        .vRewardID = sqlReader.Item("rewardID").ToString.Replace("#", "")
                        ' The cleaned card number is passed through getCardIDFormat. The existence
                        ' check and both inserts below use this formatted value.
                        .vRewardID = getCardIDFormat(.vRewardID)
                        .vPassword = sqlReader.Item("password").ToString
                        ' Points are rounded to two decimals. The previous balance is read from
                        ' the column named previewPoint.
                        .vCurrentPoint = myMathRound(valDB(sqlReader.Item("currentPoint"), 0), 2)
                        .vPreviousPoint = myMathRound(valDB(sqlReader.Item("previewPoint"), 0), 2)
                        Try
                            .vIssueTime = CDate(sqlReader.Item("issueTime"))
                        Catch ex As Exception
                        End Try
                        .vIssueBy = sqlReader.Item("issueBy").ToString
                        .vRemark = sqlReader.Item("remark").ToString

                        .vFirstName = sqlReader.Item("firstName").ToString
                        .vLastName = sqlReader.Item("lastName").ToString

                        ' Substring(0, 50) throws on strings shorter than 50 characters, and the
                        ' empty Catch then keeps the full value. The effect is that only longer
                        ' names are cut to 50 characters.
                        Try
                            .vFirstName = .vFirstName.Substring(0, 50)
                        Catch ex As Exception
                        End Try
                        Try
                            .vLastName = .vLastName.Substring(0, 50)
                        Catch ex As Exception
                        End Try
                        ' businessName goes through the same 50-character cut as the names.
                        .vBussinessName = sqlReader.Item("businessName").ToString
                        Try
                            .vBussinessName = .vBussinessName.Substring(0, 50)
                        Catch ex As Exception
                        End Try

                        ' These address, contact and store columns have no Try of their own. A
                        ' missing column sends the whole row to the read-error Catch.
                        .vStreetNumber = sqlReader.Item("streetNumber").ToString
                        .vStreetName = sqlReader.Item("streetName").ToString
                        .vAptNo = sqlReader.Item("apartmentNo").ToString
                        .vAddress = sqlReader.Item("address").ToString
                        .vCity = sqlReader.Item("city").ToString
                        .vState = sqlReader.Item("state").ToString
                        .vZip = sqlReader.Item("zip").ToString
                        .vPhoneNo = sqlReader.Item("phoneNo").ToString
                        .vPhoneNoExtension = sqlReader.Item("phoneNoExtension").ToString
                        .vEmail = sqlReader.Item("email").ToString
                        .vStoreID = sqlReader.Item("storeID").ToString
                        Try
                            .vXmlSetting = sqlReader.Item("xmlSetting").ToString
                        Catch ex As Exception
                        End Try
                        Try
                            .vStrDiscount = sqlReader.Item("strDiscount").ToString
                        Catch ex As Exception
                        End Try

                        Try
                            .vLastUpdateTime = CDate(sqlReader.Item("lastUpdateTime"))
                        Catch ex As Exception
                        End Try
                        Try
                            .vExpireTime = CDate(sqlReader.Item("expireTime").ToString)
                        Catch ex As Exception
                        End Try

                        Try
                            ' Numeric flags become Boolean: zero gives False, any other value
                            ' gives True.
                            .vUnActive = Not valDB(sqlReader.Item("unActive"), 0) = 0
                        Catch ex As Exception
                        End Try
                        Try
                            .vLevel = valDB(sqlReader.Item("level"), 0)
                        Catch ex As Exception
                        End Try
                        Try
                            .vBirthday = sqlReader.Item("birthday")
                        Catch ex As Exception
                        End Try
                        Try
                            .vSychroTime = sqlReader.Item("sychroTime").ToString
                        Catch ex As Exception
                        End Try
                        Try
                            ' The three discount flags share one Try. If an earlier column is
                            ' missing, the flags after it keep their defaults.
                            .vEnableVipDisc = Not valDB(sqlReader.Item("enableVipDisc"), 0) = 0
                            .vEnableLiqourDisc = Not valDB(sqlReader.Item("enableLiqourDisc"), 0) = 0
                            .vEnableAppeDisc = Not valDB(sqlReader.Item("enableAppeDisc"), 0) = 0
                        Catch ex As Exception
                        End Try

                    End With

                    ' The issue transaction records the imported balance as its point amount and
                    ' the card's issue time as its invoice time. The current user and terminal are
                    ' recorded as the operator.
                    newRewardTran = New rewardTran
                    newRewardTran.vID = buildNewID("t", "")
                    newRewardTran.vInvoiceTime = selectedReward.vIssueTime
                    newRewardTran.vOperatorByName = takeOrderFunction.getEmployeeName(currentUser.vID, nameAction.firstAndInitalLastName)
                    newRewardTran.vRemark = "Manually Import"
                    newRewardTran.vRewardID = selectedReward.vRewardID
                    newRewardTran.vTerminal = rstTerminalInfo.vTerminalNo
                    newRewardTran.vTranAction = "Issue"
                    newRewardTran.vPoint = selectedReward.vCurrentPoint
                    newRewardTran.vOperatorByID = currentUser.vID
                    newRewardTran.vStoreID = selectedReward.vStoreID
                    ' Rows whose card number ends up empty are skipped without being counted as
                    ' tried, succeeded or failed.
                    If selectedReward.vRewardID <> "" Then
                        totalRecord += 1
                        ' Existing cards are reported and left untouched; the import never merges
                        ' points into them.
                        If isRewardExist(selectedReward.vRewardID) Then
                            totalErrorRecord += 1
                            errorString &= "Reward Card ID" & selectedReward.vRewardID & " was Existed | Point:" & selectedReward.vCurrentPoint & vbNewLine
                        Else
                            ' The card and its issue transaction are handed over together in one
                            ' call. A False result is reported as an add error.
                            If addNewRewardAndTransaction(selectedReward, newRewardTran) = False Then
                                errorString &= "Reward Card ID" & selectedReward.vRewardID & " was Add Error | Point:" & selectedReward.vCurrentPoint & vbNewLine
                                totalErrorRecord += 1
                            Else
                                totalSuccessRecord += 1
                            End If
                        End If
                    End If

                Catch ex As Exception
                    ' Read errors raise the error count without raising totalRecord, so the failed
                    ' count can exceed the tried count in the report.
                    totalErrorRecord += 1
                    errorString &= "Reward Card ID" & selectedReward.vRewardID & " was Read Error | " & ex.Message & vbNewLine
                End Try


            End While
            sqlReader.Close()


        Catch ex As Exception
            errorString &= "Import Error: " & ex.Message & vbNewLine
        Finally
            If orgState = ConnectionState.Closed Then conWarehouse.Close()
        End Try
        Return "Total Try Import: " & totalRecord & vbNewLine & "Succes Import:" & totalSuccessRecord & vbNewLine & "Error Import: " & totalErrorRecord & vbNewLine & errorString
    End Function
    ''' <summary>
    ''' Returns up to 50 distinct stored order addresses for an exact phone number and extension
    ''' match.
    ''' </summary>
    Public Function getListOrderCustomerInfo(ByVal initPhoneNo As String, ByVal initPhonenoExtension As String) As List(Of customerInfo)

        Dim conWarehouse As DbConnection = DBfactory.CreateConnection()
        conWarehouse.ConnectionString = trnConString
        Dim sqlCommand As DbCommand = conWarehouse.CreateCommand()
        Dim sqlReader As DbDataReader
        Dim selectCustomerInfo As New customerInfo
        Dim _rt As New List(Of customerInfo)
        Dim customerID As Integer = 0
        sqlCommand.Connection = conWarehouse
        sqlCommand.CommandType = CommandType.Text
        Dim strSQL As New StringBuilder
        strSQL.Append("SELECT distinct Top 50 ")
        strSQL.Append(" [firstName],[lastName] ,[streetNumber] ,[streetName] ,[apartmentNo]")
        strSQL.Append(" ,[address],[city] ,[state] ,[zip] ,[phoneNo],[phoneNoExtension]")
        strSQL.Append(" FROM [transactionPos].[dbo].[orderCustomerInfo]")
        ' The query uses ? markers. The two cmdParameterAdd calls must stay in the same order as
        ' phoneNo and phoneNoExtension in this clause.
        strSQL.Append(" where phoneNo = ? and phoneNoExtension =?")
        cmdParameterAdd("@phoneNo", DbType.String, initPhoneNo, sqlCommand)
        cmdParameterAdd("@initPhonenoExtension", DbType.String, initPhonenoExtension, sqlCommand)

        sqlCommand.CommandText = strSQL.ToString
        Dim orgState As ConnectionState = conWarehouse.State
        Try


            If conWarehouse.State = ConnectionState.Closed Then
                Call conWarehouse.Open()
            End If
            qualifyParameterDBCommand(sqlCommand)

            sqlReader = sqlCommand.ExecuteReader(CommandBehavior.Default)
            While sqlReader.Read = True
                selectCustomerInfo = New customerInfo
                With selectCustomerInfo
                    ' vCustomerID is only a running position starting at 1 within this result, not
                    ' a stored key.
                    customerID += 1
                    .vCustomerID = customerID
                    .vFirstName = sqlReader.Item("firstName").ToString
                    .vLastName = sqlReader.Item("lastName").ToString
                    .vStreetNumber = sqlReader.Item("streetNumber").ToString
                    .vStreetName = sqlReader.Item("streetName").ToString
                    .vAptNo = sqlReader.Item("apartmentNo").ToString
                    .vAddress = sqlReader.Item("address").ToString
                    .vCity = sqlReader.Item("city").ToString
                    .vState = sqlReader.Item("state").ToString
                    .vZip = sqlReader.Item("zip").ToString

                    .vPhoneNo = sqlReader.Item("phoneNo").ToString
                    .vPhoneNoExtension = sqlReader.Item("phoneNoExtension").ToString

                End With
                _rt.Add(selectCustomerInfo)
            End While
            sqlReader.Close()

        Catch ex As Exception
            ' On any database error the caller gets an empty list after displayError, never a
            ' partial list.
            _rt = New List(Of customerInfo)
            Call displayError(ex, errorType.sql, True, "", True)
        Finally
            If orgState = ConnectionState.Closed Then conWarehouse.Close()
        End Try
        Return _rt
    End Function
    ''' <summary>
    ''' Pulls the text held between the &lt;cc&gt; and &lt;ccExpDate&gt; tags in the comment column
    ''' of past orders for one phone number and extension. It returns up to 20 distinct pairs as
    ''' returnData, with vRA and vRB holding the two parts.
    ''' </summary>
    Public Function getListRAAndRB(ByVal initPhoneNo As String, ByVal initPhonenoExtension As String) As List(Of returnData)

        Dim conWarehouse As DbConnection = DBfactory.CreateConnection()
        conWarehouse.ConnectionString = trnConString
        Dim sqlCommand As DbCommand = conWarehouse.CreateCommand()
        Dim sqlReader As DbDataReader
        Dim selectData As New returnData
        Dim _rt As New List(Of returnData)
        Dim customerID As Integer = 0
        sqlCommand.Connection = conWarehouse
        sqlCommand.CommandType = CommandType.Text
        Dim strSQL As New StringBuilder
        strSQL.Append("Select distinct Top 20 cc,ccExpDate from ")
        ' The inner query takes the 500 most recent rows by lastShowingUpDate and cuts out the
        ' text between each tag pair. Worked example: with '<cc>' at position 1 and '</cc>' at
        ' position 10, the start is 1 + 4 = 5 and the length is 10 - 1 - 4 = 5.
        strSQL.Append("(SELECT distinct Top 500 lastShowingUpDate,substring(comment,CHARINDEX('<cc>', comment)+4, CHARINDEX('</cc>', comment) -CHARINDEX('<cc>', comment)-4) as cc")
        strSQL.Append(" ,substring(comment,CHARINDEX('<ccExpDate>', comment)+11, CHARINDEX('</ccExpDate>', comment) -CHARINDEX('<ccExpDate>', comment)-11) as ccExpDate")
        strSQL.Append(" FROM [transactionPos].[dbo].[orderCustomerInfo] ")
        ' Rows where either tag pair is missing or empty give a length of zero or less, so they
        ' are filtered out before SUBSTRING could fail on them.
        strSQL.Append(" where CHARINDEX('</cc>', comment) -CHARINDEX('<cc>', comment)-4> 0")
        strSQL.Append(" and CHARINDEX('</ccExpDate>', comment) -CHARINDEX('<ccExpDate>', comment)-11> 0")
        ' The outer DISTINCT TOP 20 runs over the derived table x, which removes repeated pairs
        ' from the recent rows.
        strSQL.Append(" and phoneNo = ? and phoneNoExtension =? order by lastShowingUpDate DESC) as x")

        ' Both values are bound by position to the two ? markers, phone number first.
        cmdParameterAdd("@phoneNo", DbType.String, initPhoneNo, sqlCommand)
        cmdParameterAdd("@ initPhonenoExtension", DbType.String, initPhonenoExtension, sqlCommand)

        sqlCommand.CommandText = strSQL.ToString
        Dim orgState As ConnectionState = conWarehouse.State
        Try


            If conWarehouse.State = ConnectionState.Closed Then
                Call conWarehouse.Open()
            End If
            qualifyParameterDBCommand(sqlCommand)

            sqlReader = sqlCommand.ExecuteReader(CommandBehavior.Default)
            While sqlReader.Read = True
                selectData = New returnData
                ' vID is set before the counter increments, so the numbering starts at 0, unlike
                ' the 1-based numbering in getListOrderCustomerInfo.
                selectData.vID = customerID
                selectData.vRA = sqlReader.Item("cc").ToString
                selectData.vRB = sqlReader.Item("ccExpDate").ToString
                customerID += 1
                _rt.Add(selectData)
            End While
            sqlReader.Close()

        Catch ex As Exception
            ' Errors give an empty list after displayError, as in getListOrderCustomerInfo.
            _rt = New List(Of returnData)
            Call displayError(ex, errorType.sql, True, "", True)
        Finally
            If orgState = ConnectionState.Closed Then conWarehouse.Close()
        End Try
        Return _rt
    End Function
    ''' <summary>
    ''' Checks whether customerInfo has a row whose customerID equals the given string. The
    ''' parameter name says this string is the phone number joined with its extension.
    ''' </summary>
    Public Function isExistInCustomerdb(ByVal initPhoneAndExtsion As String) As Boolean

        Dim conWarehouse As DbConnection = DBfactory.CreateConnection()
        conWarehouse.ConnectionString = cusConString
        Dim sqlCommand As DbCommand = conWarehouse.CreateCommand()
        Dim sqlReader As DbDataReader
        sqlCommand.Connection = conWarehouse
        sqlCommand.CommandType = CommandType.Text
        Dim strSQL As New StringBuilder
        strSQL.Append("SELECT [customerID] FROM [customerPos].[dbo].[customerInfo] where [customerID] = ?")

        cmdParameterAdd("@customerID", DbType.String, initPhoneAndExtsion, sqlCommand)

        sqlCommand.CommandText = strSQL.ToString
        Dim orgState As ConnectionState = conWarehouse.State
        Try


            If conWarehouse.State = ConnectionState.Closed Then
                Call conWarehouse.Open()
            End If
            qualifyParameterDBCommand(sqlCommand)

            sqlReader = sqlCommand.ExecuteReader(CommandBehavior.Default)
            ' Any returned row sets the result to True. With no rows the function's implicit
            ' result stays False.
            While sqlReader.Read = True
                isExistInCustomerdb = True
            End While
            sqlReader.Close()

        Catch ex As Exception
            ' A database error is shown through displayError and the function returns False.
            Call displayError(ex, errorType.sql, True, "", True)
        Finally
            If orgState = ConnectionState.Closed Then conWarehouse.Close()
        End Try
    End Function
End Class

' Wraps a store web API for rewards, gift cards, tables and menus, turning each call into an HTTP
' request and mapping the JSON reply onto the program's own types. Every public method follows the
' same path: setCurrentSetting refreshes the headers, a route under /api/store/ is built with each
' argument encoded as a path segment, and DownloadString (GET) or UploadString (POST, or another
' verb when given) sends it. Newtonsoft then deserializes the reply into the declared return type.
' All methods share one WebClient and the credentials given to the constructor. A failure in the
' request or the parsing is caught, passed to displayError, and the method returns the placeholder
' value it created before the call.
Imports Newtonsoft.Json
Imports System.Net

Public Class heroWebApiServices

    ''' <summary>
    ''' The prefix for every request, joined to routes that start with a slash by plain string
    ''' concatenation, so it should hold scheme, host and any virtual path without a trailing slash;
    ''' otherwise the request path carries a double slash.
    ''' </summary>
    Private baseUrl As String = ""
    ''' <summary>
    ''' A single WebClient serves every method, and its headers stay between calls until
    ''' setCurrentSetting overwrites them. WebClient does not allow overlapping operations, so one
    ''' instance should be used by one caller at a time.
    ''' </summary>
    Private client As New WebClient
    ''' <summary>
    ''' Kept so that the authorization token can be rebuilt for each request; it is joined with the
    ''' secret and a timestamp using colons as separators.
    ''' </summary>
    Private clientID As String = ""
    Private clientSecret As String = ""
    ''' <summary>
    ''' Credentials must be stored before setCurrentSetting runs, because that method reads clientID
    ''' and clientSecret to build the token. BaseAddress is also set, but each method passes an
    ''' absolute address built from baseUrl.
    ''' </summary>
    Public Sub New(initBaseUrl As String, initClientID As String, initClientSecret As String)
        baseUrl = initBaseUrl
        client.BaseAddress = initBaseUrl
        clientSecret = initClientSecret
        clientID = initClientID
        ' Runs last so that the headers exist even before the first method call; each method still
        ' calls it again.
        setCurrentSetting()
    End Sub
    ''' <summary>
    ''' Rebuilds the request headers. Every public method calls it first, so each request carries a
    ''' token stamped with the time of that call, not the time the object was created.
    ''' </summary>
    Private Sub setCurrentSetting()
        ' Declares the POST bodies from UploadString to be JSON, which is what
        ' JsonConvert.SerializeObject produces in the upload methods.
        client.Headers("Content-Type") = "application/json"
        '----------add in 2019-06-07
        Dim tempTime As DateTime = DateTime.Now
        ' The plain token is "clientID:clientSecret:stamp". The stamp is the current local time in
        ' the "u" sortable pattern, passed through getWebApiParamEncodeString, and the whole
        ' string is then encrypted with mySecurity.Encrypt. The server must reverse these steps in
        ' the opposite order: Base64, then decrypt, then split on the colons.
        Dim tempToken As String = defineVariable.mySecurity.Encrypt(clientID & ":" & clientSecret & ":" & posCommonApi.getWebApiParamEncodeString(tempTime.ToString("u")))
        ' ASCII is used for the bytes, so the encrypted text is expected to hold only ASCII
        ' characters, because any other character would become '?' before encoding.
        tempToken = Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(tempToken))
        ' Uses the Basic scheme label, but the value is the Base64 of the encrypted token rather
        ' than a bare "user:password" pair.
        client.Headers(HttpRequestHeader.Authorization) = "Basic " & tempToken
    End Sub

    ''' <summary>
    ''' Fetches one reward by ID with a GET request. If the request fails, the caller gets an empty
    ''' new reward instead of an exception.
    ''' </summary>
    Public Function getRewardWs(initRewardID As String) As reward
        setCurrentSetting()
        ' The ID is encoded before it becomes a path segment, so characters such as "/" in it
        ' cannot split the route.
        Dim serviceURL As String = String.Format("/api/store/getRewardWs/{0}", posCommonApi.getWebApiParamEncodeString(initRewardID))
        Dim tempRtnData As New reward
        Try
            ' A non-success HTTP status makes DownloadString throw a WebException, which lands in
            ' the Catch below together with any JSON parse error.
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(reward))
        Catch ex As Exception
            ' After reporting the error, control falls through to the Return, which hands back the
            ' placeholder created above. A failure and an empty record therefore look alike to the
            ' caller.
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function

    ''' <summary>
    ''' Returns False both when the server reports that the reward does not exist and when the call
    ''' fails, so a False result cannot be read as "absent" alone.
    ''' </summary>
    Public Function isRewardExistWs(initRewardID As String) As Boolean
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/isRewardExistWs/{0}", posCommonApi.getWebApiParamEncodeString(initRewardID))
        Dim tempRtnData As Boolean = False
        Try
            ' If the body is JSON null, DeserializeObject returns Nothing, which VB converts to
            ' False when it is assigned to a Boolean.
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(Boolean))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Fetches a single reward transaction by its own ID; on failure it returns an empty new
    ''' rewardTran.
    ''' </summary>
    Public Function getRewardTranWs(initRewardTranID As String) As rewardTran
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getRewardTranWs/{0}", posCommonApi.getWebApiParamEncodeString(initRewardTranID))
        Dim tempRtnData As New rewardTran
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(rewardTran))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Lists the transactions for a reward ID. On failure the list is empty, but a JSON null reply
    ''' replaces it with Nothing, so callers iterating the result should allow for both.
    ''' </summary>
    Public Function getRewardCardHistoryWs(initRewardID As String) As List(Of rewardTran)
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getRewardCardHistoryWs/{0}", posCommonApi.getWebApiParamEncodeString(initRewardID))
        Dim tempRtnData As New List(Of rewardTran)
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(List(Of rewardTran)))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Five path segments in fixed order: start, stop, terminal, employee, store. The terminal
    ''' number is not encoded, and String.Format writes the default -1 as "-1". For example,
    ''' terminal 3 with the other filters left at their defaults gives
    ''' ".../{start}/{stop}/3/{e}/{e}", where {e} is the encoded empty string.
    ''' </summary>
    Public Function getRewardCardTranSummaryWs(initStartTime As DateTime, initStopTime As DateTime, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional initStoreID As String = "") As List(Of rewardTran)
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getRewardCardTranSummaryWs/{0}/{1}/{2}/{3}/{4}", posCommonApi.getWebApiParamEncodeString(initStartTime), posCommonApi.getWebApiParamEncodeString(initStopTime), initTerminalNo, posCommonApi.getWebApiParamEncodeString(initEmployeeID), posCommonApi.getWebApiParamEncodeString(initStoreID))
        Dim tempRtnData As New List(Of rewardTran)
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(List(Of rewardTran)))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Uses the same argument order and segment layout as getRewardCardTranSummaryWs, but calls the
    ''' Total route; the reply is still read as a list of rewardTran.
    ''' </summary>
    Public Function getRewardCardTranSummaryTotalWs(initStartTime As DateTime, initStopTime As DateTime, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional initStoreID As String = "") As List(Of rewardTran)
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getRewardCardTranSummaryTotalWs/{0}/{1}/{2}/{3}/{4}", posCommonApi.getWebApiParamEncodeString(initStartTime), posCommonApi.getWebApiParamEncodeString(initStopTime), initTerminalNo, posCommonApi.getWebApiParamEncodeString(initEmployeeID), posCommonApi.getWebApiParamEncodeString(initStoreID))
        Dim tempRtnData As New List(Of rewardTran)
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(List(Of rewardTran)))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' UploadString with no method argument sends a POST. The body is the JSON of the whole
    ''' transaction, and the server's JSON Boolean becomes the result.
    ''' </summary>
    Public Function updateRewardAndRewardTranWs(initRewardTran As rewardTran) As Boolean
        setCurrentSetting()
        Dim tempRtnData As Boolean = False
        Dim serviceURL As String = String.Format("/api/store/updateRewardAndRewardTranWs")
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.UploadString(baseUrl + serviceURL, JsonConvert.SerializeObject(initRewardTran)), GetType(Boolean))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Sends a new reward and its first transaction together in one POST body.
    ''' </summary>
    Public Function addNewRewardAndTransactionWs(initReward As reward, initRewardTran As rewardTran) As Boolean
        setCurrentSetting()
        Dim tempRtnData As Boolean = False
        Dim serviceURL As String = String.Format("/api/store/addNewRewardAndTransactionWs")
        Try
            ' The transaction is attached to the caller's reward object before serialization, so
            ' both travel nested in one JSON document. The caller's reward keeps this reference
            ' after the call. Because the assignment is inside Try, a Nothing reward causes an
            ' exception that is caught, and the method returns False.
            initReward.vCurrentRewardTran = initRewardTran
            tempRtnData = JsonConvert.DeserializeObject(client.UploadString(baseUrl + serviceURL, JsonConvert.SerializeObject(initReward)), GetType(Boolean))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Posts the whole reward as JSON; the result is False if the server says so or if the call
    ''' fails.
    ''' </summary>
    Public Function updateRewardInfoWs(initReward As reward) As Boolean
        setCurrentSetting()
        Dim tempRtnData As Boolean = False
        Dim serviceURL As String = String.Format("/api/store/updateRewardInfoWs")
        Dim tempList As New List(Of rewardTran)
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.UploadString(baseUrl + serviceURL, JsonConvert.SerializeObject(initReward)), GetType(Boolean))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' The ID goes out twice: encoded in the path and as the raw POST body. The body is the plain
    ''' string, not JSON-serialized.
    ''' </summary>
    Public Function deleteRewardAndTransactionWs(initID As String) As Boolean
        setCurrentSetting()
        Dim tempRtnData As Boolean = False
        Dim serviceURL As String = String.Format("/api/store/deleteRewardAndTransactionWs/{0}", posCommonApi.getWebApiParamEncodeString(initID))
        Dim tempList As New List(Of rewardTran)
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.UploadString(baseUrl + serviceURL, initID), GetType(Boolean))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Overload with a single path segment. VB picks it for a call with no arguments or with one
    ''' string; the clause text is sent to the server as an encoded path segment.
    ''' </summary>
    Public Function getAllRewardWs(Optional iniSqlClause As String = "") As List(Of reward)
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getAllRewardWs/{0}", posCommonApi.getWebApiParamEncodeString(iniSqlClause))
        Dim tempRtnData As New List(Of reward)
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(List(Of reward)))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Overload with three string segments (start, stop, store). A call with two or three strings
    ''' resolves here rather than to the one-segment form above.
    ''' </summary>
    Public Function getAllRewardWs(initStartTime As String, initStopTime As String, Optional initStoreID As String = "") As List(Of reward)
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getAllRewardWs/{0}/{1}/{2}", posCommonApi.getWebApiParamEncodeString(initStartTime), posCommonApi.getWebApiParamEncodeString(initStopTime), posCommonApi.getWebApiParamEncodeString(initStoreID))
        Dim tempRtnData As New List(Of reward)
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(List(Of reward)))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function

    ''' <summary>
    ''' initIsShowMsg is passed to displayError both as the window-message flag and as the error-log
    ''' flag, so False turns off both together.
    ''' </summary>
    Public Function addNewRewardTranScanByCustomerWs(initRewardTran As rewardTran, Optional initIsShowMsg As Boolean = True) As Boolean
        setCurrentSetting()
        Dim tempRtnData As Boolean = False
        Dim serviceURL As String = String.Format("/api/store/addNewRewardTranScanByCustomerWs")
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.UploadString(baseUrl + serviceURL, JsonConvert.SerializeObject(initRewardTran)), GetType(Boolean))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf, initIsShowMsg, "", initIsShowMsg)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Picks the route from the store ID: an empty string calls testAuthorization, and any other
    ''' value calls testAuthorizationStoreID with the encoded ID. The reply is read as a JSON
    ''' string; the result is "" on failure and Nothing if the body is null.
    ''' </summary>
    Public Function testAuthorization(Optional initStoreID As String = "") As String
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/testAuthorization")
        If initStoreID <> "" Then
            serviceURL = String.Format("/api/store/testAuthorizationStoreID/{0}", posCommonApi.getWebApiParamEncodeString(initStoreID))
        End If
        Dim tempRtnData As String = ""
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(String))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Posts a table as JSON; initIsShowMsg controls error reporting in the same way as in
    ''' addNewRewardTranScanByCustomerWs.
    ''' </summary>
    Public Function saveTableWs(initTable As table, Optional initIsShowMsg As Boolean = True) As Boolean
        setCurrentSetting()
        Dim tempRtnData As Boolean = False
        Dim serviceURL As String = String.Format("/api/store/saveTableWs")
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.UploadString(baseUrl + serviceURL, JsonConvert.SerializeObject(initTable)), GetType(Boolean))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf, initIsShowMsg, "", initIsShowMsg)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Posts a table section as JSON, with the same error-flag handling as saveTableWs.
    ''' </summary>
    Public Function saveTableSectionWs(initTableSection As tableSection, Optional initIsShowMsg As Boolean = True) As Boolean
        setCurrentSetting()
        Dim tempRtnData As Boolean = False
        Dim serviceURL As String = String.Format("/api/store/saveTableSectionWs")
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.UploadString(baseUrl + serviceURL, JsonConvert.SerializeObject(initTableSection)), GetType(Boolean))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf, initIsShowMsg, "", initIsShowMsg)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Both segments are always present in the route; the default empty store ID is still encoded
    ''' and sent.
    ''' </summary>
    Public Function deleleteAllTableSectionAndTableWs(initOrderType As String, Optional initStoreID As String = "") As Boolean
        setCurrentSetting()
        Dim tempRtnData As Boolean = False
        Dim serviceURL As String = String.Format("/api/store/deleleteAllTableSectionAndTableWs/{0}/{1}", posCommonApi.getWebApiParamEncodeString(initOrderType), posCommonApi.getWebApiParamEncodeString(initStoreID))

        Try
            ' The three-argument UploadString uses the given string as the HTTP verb, so this
            ' sends a "Delete" request with an empty body and expects a JSON Boolean back.
            tempRtnData = JsonConvert.DeserializeObject(client.UploadString(baseUrl + serviceURL, "Delete", ""), GetType(Boolean))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function


#Region "giftCard"
    ''' <summary>
    ''' Works like addNewRewardAndTransactionWs: the transaction is attached to the caller's gift
    ''' card through vCurrentGiftCarddTran and sent nested in one POST body. A Nothing card fails
    ''' inside Try and returns False.
    ''' </summary>
    Public Function addNewGiftCardAndTransactionWs(initGiftCard As giftCard, initGiftCardTran As giftCardTran) As Boolean
        setCurrentSetting()
        Dim tempRtnData As Boolean = False
        Dim serviceURL As String = String.Format("/api/store/addNewGiftCardAndTransactionWs")
        Try
            initGiftCard.vCurrentGiftCarddTran = initGiftCardTran
            tempRtnData = JsonConvert.DeserializeObject(client.UploadString(baseUrl + serviceURL, JsonConvert.SerializeObject(initGiftCard)), GetType(Boolean))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Posts only the transaction as JSON. The With block adds nothing to the request, because the
    ''' full object is serialized.
    ''' </summary>
    Public Function updateGiftCardAndAddTransactionWs(initGiftCardTran As giftCardTran) As Boolean
        setCurrentSetting()
        Dim tempRtnData As Boolean = False
        Dim serviceURL As String = String.Format("/api/store/updateGiftCardAndAddTransactionWs")
        Try
            With initGiftCardTran
                tempRtnData = JsonConvert.DeserializeObject(client.UploadString(baseUrl + serviceURL, JsonConvert.SerializeObject(initGiftCardTran)), GetType(Boolean))
            End With
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Fetches one gift card by ID with a GET request; on failure it returns an empty new giftCard.
    ''' </summary>
    Public Function getGiftcardWs(initGiftCardID As String) As giftCard
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getGiftcardWs/{0}", posCommonApi.getWebApiParamEncodeString(initGiftCardID))
        Dim tempRtnData As New giftCard
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(giftCard))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Lists a card's transactions. The result is an empty list on failure and Nothing if the
    ''' server replies with null.
    ''' </summary>
    Public Function getGiftcardTranHistoryWs(initGiftCardID As String) As List(Of giftCardTran)
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getGiftcardTranHistoryWs/{0}", posCommonApi.getWebApiParamEncodeString(initGiftCardID))
        Dim tempRtnData As New List(Of giftCardTran)
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(List(Of giftCardTran)))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' initIsShowMsg is written into the route as a second segment, "True" or "False" as
    ''' String.Format renders it. It is not passed to displayError here, so local errors are
    ''' reported with the defaults.
    ''' </summary>
    Public Function getGiftcardTranOnlyWs(initID As String, Optional initIsShowMsg As Boolean = True) As giftCardTran
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getGiftcardTranOnlyWs/{0}/{1}", posCommonApi.getWebApiParamEncodeString(initID), initIsShowMsg)
        Dim tempRtnData As New giftCardTran
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(giftCardTran))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Same five-segment layout as the reward summary: start, stop, terminal (unencoded, -1 by
    ''' default), employee, store.
    ''' </summary>
    Public Function getGiftcardTranSummaryWs(initStartTime As DateTime, initStopTime As DateTime, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional initStoreID As String = "") As List(Of giftCardTran)
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getGiftcardTranSummaryWs/{0}/{1}/{2}/{3}/{4}", posCommonApi.getWebApiParamEncodeString(initStartTime), posCommonApi.getWebApiParamEncodeString(initStopTime), initTerminalNo, posCommonApi.getWebApiParamEncodeString(initEmployeeID), posCommonApi.getWebApiParamEncodeString(initStoreID))
        Dim tempRtnData As New List(Of giftCardTran)
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(List(Of giftCardTran)))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Overload taking two optional strings. A call with no arguments or with string arguments
    ''' resolves here, while DateTime arguments select the overload below.
    ''' </summary>
    Public Function getAllGiftcardWs(Optional initStoreID As String = "", Optional initClause As String = "") As List(Of giftCard)
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getAllGiftcardWs/{0}/{1}", posCommonApi.getWebApiParamEncodeString(initStoreID), posCommonApi.getWebApiParamEncodeString(initClause))
        Dim tempRtnData As New List(Of giftCard)
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(List(Of giftCard)))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Overload by time range. Because its first two parameters are DateTime, VB chooses it only
    ''' when dates are passed.
    ''' </summary>
    Public Function getAllGiftcardWs(initStartTime As DateTime, initStopTime As DateTime, Optional initStoreID As String = "") As List(Of giftCard)
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getAllGiftcardWs/{0}/{1}/{2}", posCommonApi.getWebApiParamEncodeString(initStartTime), posCommonApi.getWebApiParamEncodeString(initStopTime), posCommonApi.getWebApiParamEncodeString(initStoreID))
        Dim tempRtnData As New List(Of giftCard)
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(List(Of giftCard)))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Same contract as isRewardExistWs: False covers "absent", "server said no" and "request
    ''' failed".
    ''' </summary>
    Public Function isGiftCardExistWs(initGiftCardID As String) As Boolean
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/isGiftCardExistWs/{0}", posCommonApi.getWebApiParamEncodeString(initGiftCardID))
        Dim tempRtnData As Boolean = False
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(Boolean))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' The void is requested with GET through DownloadString, so the server route must accept GET
    ''' for this action.
    ''' </summary>
    Public Function voidGiftCardTransactionOnlyWs(initGiftCardTranID As String) As Boolean
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/voidGiftCardTransactionOnlyWs/{0}", posCommonApi.getWebApiParamEncodeString(initGiftCardTranID))
        Dim tempRtnData As Boolean = False
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(Boolean))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function

    ''' <summary>
    ''' Seven segments in fixed order: start, stop, terminal, employee, store, clause, payment type.
    ''' Only the terminal number is sent unencoded.
    ''' </summary>
    Public Function getSumGiftCardSellAmountByPaymentSummaryWs(initStartTime As DateTime, initStopTime As DateTime, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional initStoreID As String = "", Optional initSqlClause As String = "", Optional initPaymentType As String = "") As List(Of returnData)
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getSumGiftCardSellAmountByPaymentSummaryWs/{0}/{1}/{2}/{3}/{4}/{5}/{6}", posCommonApi.getWebApiParamEncodeString(initStartTime), posCommonApi.getWebApiParamEncodeString(initStopTime), initTerminalNo, posCommonApi.getWebApiParamEncodeString(initEmployeeID), posCommonApi.getWebApiParamEncodeString(initStoreID), posCommonApi.getWebApiParamEncodeString(initSqlClause), posCommonApi.getWebApiParamEncodeString(initPaymentType))
        Dim tempRtnData As New List(Of returnData)
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(List(Of returnData)))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Seven segments. The transaction type comes before the clause here, the opposite of the
    ''' payment-type order in the method above, so arguments must follow each method's own
    ''' signature.
    ''' </summary>
    Public Function getSumGiftCardTransactionTypeSummaryWs(initStartTime As DateTime, initStopTime As DateTime, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional initStoreID As String = "", Optional initTranActionType As String = "", Optional initSqlClause As String = "") As returnData
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getSumGiftCardTransactionTypeSummaryWs/{0}/{1}/{2}/{3}/{4}/{5}/{6}", posCommonApi.getWebApiParamEncodeString(initStartTime), posCommonApi.getWebApiParamEncodeString(initStopTime), initTerminalNo, posCommonApi.getWebApiParamEncodeString(initEmployeeID), posCommonApi.getWebApiParamEncodeString(initStoreID), posCommonApi.getWebApiParamEncodeString(initTranActionType), posCommonApi.getWebApiParamEncodeString(initSqlClause))
        Dim tempRtnData As New returnData
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(returnData))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Six segments, with no type filter. The reply is a single returnData, which is an empty new
    ''' one on failure.
    ''' </summary>
    Public Function getSumGiftCardTransactionAddValueSummaryWs(initStartTime As DateTime, initStopTime As DateTime, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional initStoreID As String = "", Optional initSqlClause As String = "") As returnData
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getSumGiftCardTransactionAddValueSummaryWs/{0}/{1}/{2}/{3}/{4}/{5}", posCommonApi.getWebApiParamEncodeString(initStartTime), posCommonApi.getWebApiParamEncodeString(initStopTime), initTerminalNo, posCommonApi.getWebApiParamEncodeString(initEmployeeID), posCommonApi.getWebApiParamEncodeString(initStoreID), posCommonApi.getWebApiParamEncodeString(initSqlClause))
        Dim tempRtnData As New returnData
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(returnData))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Uses the same six-segment layout and failure result as the add-value summary, but calls the
    ''' redeem route.
    ''' </summary>
    Public Function getSumGiftCardTransactionRedeemOrMinusValueSummaryWs(initStartTime As DateTime, initStopTime As DateTime, Optional initTerminalNo As Integer = -1, Optional initEmployeeID As String = "", Optional initStoreID As String = "", Optional initSqlClause As String = "") As returnData
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getSumGiftCardTransactionRedeemOrMinusValueSummaryWs/{0}/{1}/{2}/{3}/{4}/{5}", posCommonApi.getWebApiParamEncodeString(initStartTime), posCommonApi.getWebApiParamEncodeString(initStopTime), initTerminalNo, posCommonApi.getWebApiParamEncodeString(initEmployeeID), posCommonApi.getWebApiParamEncodeString(initStoreID), posCommonApi.getWebApiParamEncodeString(initSqlClause))
        Dim tempRtnData As New returnData
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(returnData))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
#End Region

    ''' <summary>
    ''' The call sites that take initIsShowMsg pass it twice, for isShowWindowsMsg and for
    ''' isAddErrorLog; all the others rely on both defaulting to True.
    ''' </summary>
    Private Sub displayError(errorException As Exception, initErrorType As defineVariable.errorType, Optional isShowWindowsMsg As Boolean = True, Optional initMsg As String = "", Optional isAddErrorLog As Boolean = True)
        Dim Msg As String = errorException.ToString
    End Sub

    ''' <summary>
    ''' All three values travel as encoded path segments in a GET request. The reply is read as a
    ''' reward, and an empty new reward is returned on failure.
    ''' </summary>
    Public Function getVerifyRewardOneTimeCode(initRewardID As String, initNewOneTimeCode As String, initNewOneTimeCodeCreatedTime As DateTime) As reward
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getVerifyRewardOneTimeCodeWs/{0}/{1}/{2}", posCommonApi.getWebApiParamEncodeString(initRewardID), posCommonApi.getWebApiParamEncodeString(initNewOneTimeCode), posCommonApi.getWebApiParamEncodeString(initNewOneTimeCodeCreatedTime))
        Dim tempRtnData As New reward
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(reward))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' The data lives in the path. The POST body is only the JSON of an empty string, which is two
    ''' quote characters.
    ''' </summary>
    Public Function updateRewardOneTimeCode(initRewardID As String, initNewOneTimeCode As String, initNewOneTimeCodeCreatedTime As DateTime) As Boolean
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/updateRewardOneTimeCodeWs/{0}/{1}/{2}", posCommonApi.getWebApiParamEncodeString(initRewardID), posCommonApi.getWebApiParamEncodeString(initNewOneTimeCode), posCommonApi.getWebApiParamEncodeString(initNewOneTimeCodeCreatedTime))
        ' This is not set explicitly, but a VB Boolean starts as False, so a failed call returns
        ' False.
        Dim tempValue As Boolean
        Try
            tempValue = JsonConvert.DeserializeObject(client.UploadString(baseUrl + serviceURL, JsonConvert.SerializeObject("")), GetType(Boolean))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempValue
    End Function

    ''' <summary>
    ''' Returns the dishes for one store. The result is an empty list on failure, as in the other
    ''' list methods.
    ''' </summary>
    Public Function getRstMenuDish(initStoreID As String) As List(Of menuDish)
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getRstMenuDishWs/{0}", posCommonApi.getWebApiParamEncodeString(initStoreID))
        Dim tempRtnData As New List(Of menuDish)
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(List(Of menuDish)))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Returns the food types for the store and reads them as menuFoodType items.
    ''' </summary>
    Public Function getFoodTypeID(initStoreID As String) As List(Of menuFoodType)
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getFoodTypeIDWs/{0}", posCommonApi.getWebApiParamEncodeString(initStoreID))
        Dim tempRtnData As New List(Of menuFoodType)
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(List(Of menuFoodType)))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Accessories are read into menuSubDish items, the same element type as requests and cooking
    ''' styles.
    ''' </summary>
    Public Function getMenuAccessory(initStoreID As String) As List(Of menuSubDish)
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getMenuAccessoryWs/{0}", posCommonApi.getWebApiParamEncodeString(initStoreID))
        Dim tempRtnData As New List(Of menuSubDish)
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(List(Of menuSubDish)))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Has the same shape as getMenuAccessory; only the route differs.
    ''' </summary>
    Public Function getMenuRequest(initStoreID As String) As List(Of menuSubDish)
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getMenuRequestWs/{0}", posCommonApi.getWebApiParamEncodeString(initStoreID))
        Dim tempRtnData As New List(Of menuSubDish)
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(List(Of menuSubDish)))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' The flag is formatted unencoded as "True" or "False", so the defaults produce
    ''' ".../getMenuCookingStyleWs/False/{e}", where {e} is the encoded empty store ID.
    ''' </summary>
    Public Function getMenuCookingStyle(Optional initIsAllSubFoodType As Boolean = False, Optional initStoreID As String = "") As List(Of menuSubDish)
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getMenuCookingStyleWs/{0}/{1}", initIsAllSubFoodType, posCommonApi.getWebApiParamEncodeString(initStoreID))
        Dim tempRtnData As New List(Of menuSubDish)
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(List(Of menuSubDish)))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Looks up one dish by ID, optionally within a store. The store segment is always sent, empty
    ''' by default.
    ''' </summary>
    Public Function getMenuDish(initDishID As String, Optional initStoreID As String = "") As menuDish
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getMenuDishWs/{0}/{1}", posCommonApi.getWebApiParamEncodeString(initDishID), posCommonApi.getWebApiParamEncodeString(initStoreID))
        Dim tempRtnData As New menuDish
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(menuDish))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Has the same two-segment route as getMenuDish, but reads the reply as a menuSubDish.
    ''' </summary>
    Public Function getMenuSubDish(initDishID As String, Optional initStoreID As String = "") As menuSubDish
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getMenuSubDishWs/{0}/{1}", posCommonApi.getWebApiParamEncodeString(initDishID), posCommonApi.getWebApiParamEncodeString(initStoreID))
        Dim tempRtnData As New menuSubDish
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(menuSubDish))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Posts the dish as JSON. initIsShowMsg controls both error flags, as in the other save
    ''' methods.
    ''' </summary>
    Public Function saveMenuDishWs(initMenuDish As menuDish, Optional initIsShowMsg As Boolean = True) As Boolean
        setCurrentSetting()
        Dim tempRtnData As Boolean = False
        Dim serviceURL As String = String.Format("/api/store/saveMenuDishWs")
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.UploadString(baseUrl + serviceURL, JsonConvert.SerializeObject(initMenuDish)), GetType(Boolean))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf, initIsShowMsg, "", initIsShowMsg)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Posts the sub dish as JSON, with the same error-flag handling as saveMenuDishWs.
    ''' </summary>
    Public Function saveMenuSubDishWs(initMenuSubDish As menuSubDish, Optional initIsShowMsg As Boolean = True) As Boolean
        setCurrentSetting()
        Dim tempRtnData As Boolean = False
        Dim serviceURL As String = String.Format("/api/store/saveMenuSubDishWs")
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.UploadString(baseUrl + serviceURL, JsonConvert.SerializeObject(initMenuSubDish)), GetType(Boolean))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf, initIsShowMsg, "", initIsShowMsg)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' Posts a body of the JSON literal null, since the store ID is in the path. The server's reply
    ''' is read as a string, and the result is "" on failure.
    ''' </summary>
    Public Function updateFastPerformanceForMenuAndSystemWs(initStoreID As String, Optional initIsShowMsg As Boolean = True) As String
        setCurrentSetting()
        Dim tempRtnData As String = ""
        Dim serviceURL As String = String.Format("/api/store/updateFastPerformanceForMenuAndSystemWs/{0}", posCommonApi.getWebApiParamEncodeString(initStoreID))
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.UploadString(baseUrl + serviceURL, JsonConvert.SerializeObject(Nothing)), GetType(String))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf, initIsShowMsg, "", initIsShowMsg)
        End Try
        Return tempRtnData
    End Function
    ''' <summary>
    ''' initType and initIsWebOrder are formatted unencoded. For example, type 2 with the defaults
    ''' gives ".../getAllFoodTypeWs/2/False/{e}/{e}", with {e} being the encoded empty strings for
    ''' store and sort.
    ''' </summary>
    Public Function getAllFoodType(initType As Integer, Optional initIsWebOrder As Boolean = False, Optional initStoreID As String = "", Optional initSortClause As String = "") As List(Of menuFoodType)
        setCurrentSetting()
        Dim serviceURL As String = String.Format("/api/store/getAllFoodTypeWs/{0}/{1}/{2}/{3}", initType, initIsWebOrder, posCommonApi.getWebApiParamEncodeString(initStoreID), posCommonApi.getWebApiParamEncodeString(initSortClause))
        Dim tempRtnData As New List(Of menuFoodType)
        Try
            tempRtnData = JsonConvert.DeserializeObject(client.DownloadString(baseUrl + serviceURL), GetType(List(Of menuFoodType)))
        Catch ex As Exception
            displayError(ex, defineVariable.errorType.wcf)
        End Try
        Return tempRtnData
    End Function
End Class

' Holds one credit batch record as plain get/set properties. It keeps an id, the batch time, a
' total amount, operator and store, a terminal number, and update and sync timestamps. It also
' keeps three text payloads: an XML serialization, a server transaction-detail list and an XML
' settings text. Nothing is computed or checked, so vTotalBatchAmount is whatever the caller
' assigned and is not summed from the detail text.
Imports System.Data.SqlClient

Public Class creditBatch
    Private ID As String = ""
    ''' <summary>
    ''' Assigning Nothing stores DateTime.MinValue. On a fresh object, batchTime, lastUpdateTime and
    ''' sychroTime all hold that value and compare equal.
    ''' </summary>
    Private batchTime As DateTime = Nothing
    ''' <summary>
    ''' The total is a Double, so money sums carry binary rounding error and should be rounded
    ''' before comparing.
    ''' </summary>
    Private totalBatchAmount As Double = 0
    ''' <summary>
    ''' The three text payloads are stored unparsed and start empty, so readers must allow for an
    ''' empty string before loading them as XML.
    ''' </summary>
    Private xmlSerialization As String = ""
    Private serverListTransactionDetail As String = ""
    Private message As String = ""
    Private operatorID As String = ""
    Private operatorName As String = ""
    Private storeID As String = ""
    Private lastUpdateTime As DateTime = Nothing
    Private sychroTime As DateTime = Nothing
    Private xmlSetting As String = ""
    ''' <summary>
    ''' Starts at -1, so a batch never given a terminal differs from terminal 0.
    ''' </summary>
    Private terminalNo As Integer = -1
    Public Property vTerminalNo() As Integer
        Get
            Return terminalNo
        End Get
        Set(ByVal value As Integer)
            terminalNo = value
        End Set
    End Property
    Public Property vID() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property
    Public Property vBatchTime() As DateTime
        Get
            Return batchTime
        End Get
        Set(ByVal value As DateTime)
            batchTime = value
        End Set
    End Property
    Public Property vTotalBatchAmount() As Double
        Get
            Return totalBatchAmount
        End Get
        Set(ByVal value As Double)
            totalBatchAmount = value
        End Set
    End Property
    Public Property vXmlSerialization() As String
        Get
            Return xmlSerialization
        End Get
        Set(ByVal value As String)
            xmlSerialization = value
        End Set
    End Property
    Public Property vServerListTransactionDetail() As String
        Get
            Return serverListTransactionDetail
        End Get
        Set(ByVal value As String)
            serverListTransactionDetail = value
        End Set
    End Property
    Public Property vMessage() As String
        Get
            Return message
        End Get
        Set(ByVal value As String)
            message = value
        End Set
    End Property
    Public Property vOperatorID() As String
        Get
            Return operatorID
        End Get
        Set(ByVal value As String)
            operatorID = value
        End Set
    End Property
    Public Property vOperatorName() As String
        Get
            Return operatorName
        End Get
        Set(ByVal value As String)
            operatorName = value
        End Set
    End Property

    Public Property vStoreID() As String
        Get
            Return storeID
        End Get
        Set(ByVal value As String)
            storeID = value
        End Set
    End Property
    Public Property vLastUpdateTime() As DateTime
        Get
            Return lastUpdateTime
        End Get
        Set(ByVal value As DateTime)
            lastUpdateTime = value
        End Set
    End Property
    Public Property vSychroTime() As DateTime
        Get
            Return sychroTime
        End Get
        Set(ByVal value As DateTime)
            sychroTime = value
        End Set
    End Property
    Public Property vXmlSetting() As String
        Get
            Return xmlSetting
        End Get
        Set(ByVal value As String)
            xmlSetting = value
        End Set
    End Property
End Class

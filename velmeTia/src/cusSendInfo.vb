' Holds one outgoing customer message as plain get/set properties with no logic of its own. It
' keeps the recipient, subject, body, remark, customer and sender ids, created and last-update
' times, and integer status and type codes.
Imports System.Data.SqlClient

Public Class cusSendInfo
    Private ID As String = ""
    Private customerID As String = ""
    Private toWho As String = ""
    Private subject As String = ""
    Private body As String = ""
    Private remark As String = ""
    ''' <summary>
    ''' Defaults to DateTime.MinValue, as does lastUpdateTime, until a caller assigns a time.
    ''' </summary>
    Private createdDate As DateTime = Nothing 'Date nearest create orderfeedback
    Private lastUpdateTime As DateTime = Nothing
    ''' <summary>
    ''' Because status starts at 0, a newly built object reads as not yet sent under the scheme
    ''' above until someone sets 1.
    ''' </summary>
    Private status As Integer = 0 'Kiểm tra data này có gửi chưa với đã gửi =1
    ''' <summary>
    ''' No property rejects codes outside those listed, so any integer can be stored.
    ''' </summary>
    Private type As Integer = 0 'Phân ra loại Email ,'1: email Customerinfo;2:Booking;0:unknow
    Private sendByID As String = ""

    ''' <summary>
    ''' The property is named vSendIDBy while its field is sendByID. Both name the same value, so
    ''' search for either spelling when changing it.
    ''' </summary>
    Public Property vSendIDBy() As String
        Get
            Return sendByID
        End Get
        Set(ByVal value As String)
            sendByID = value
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

    Public Property vCustomerID() As String
        Get
            Return customerID
        End Get
        Set(ByVal value As String)
            customerID = value
        End Set
    End Property
    Public Property vToWho() As String
        Get
            Return toWho
        End Get
        Set(ByVal value As String)
            toWho = value
        End Set
    End Property

    Public Property vSubject() As String
        Get
            Return subject
        End Get
        Set(ByVal value As String)
            subject = value
        End Set
    End Property
    Public Property vBody() As String
        Get
            Return body
        End Get
        Set(ByVal value As String)
            body = value
        End Set
    End Property

    Public Property vRemark() As String
        Get
            Return remark
        End Get
        Set(ByVal value As String)
            remark = value
        End Set
    End Property


    Public Property vCreatedDate() As DateTime
        Get
            Return createdDate
        End Get
        Set(ByVal value As DateTime)
            createdDate = value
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

    Public Property vStatus() As Integer
        Get
            Return status
        End Get
        Set(ByVal value As Integer)
            status = value
        End Set
    End Property
    Public Property vType() As Integer
        Get
            Return type
        End Get
        Set(ByVal value As Integer)
            type = value
        End Set
    End Property

End Class

' Stands in for the POSLink2 SDK's request and response groups (PAX card terminal). Every text
' field starts as "", so a group the terminal left empty still reads safely.
Namespace POSLink2.Util
    ''' <summary>The amounts asked for, in cents written as digits.</summary>
    Public Class AmountReq
        Public TransactionAmount As String = ""
        Public TipAmount As String = ""
    End Class
    ''' <summary>"T" lets the terminal take a request that repeats an earlier one.</summary>
    Public Class AccountReq
        Public DupOverrideFlag As String = ""
    End Class
    Public Class CheckReq
    End Class
    ''' <summary>OrigRefNum names the earlier transaction a void, return or adjust acts on.</summary>
    Public Class TraceReq
        Public InvoiceNumber As String = ""
        Public OrigRefNum As String = ""
        Public EcrRefNum As String = ""
    End Class
    Public Class AvsReq
    End Class
    Public Class CashierReq
        Public ClerkID As String = ""
    End Class
    Public Class CommercialReq
    End Class
    Public Class MotoECommerceReq
    End Class
    ''' <summary>Sent with a payment and echoed back in its answer.</summary>
    Public Class Restaurant
        Public TableNumber As String = ""
        Public GuestNumber As String = ""
        Public TicketNumber As String = ""
    End Class
    Public Class HostGateway
    End Class
    Public Class TransactionBehavior
        Public StatusReportFlag As String = ""
        Public SignatureCaptureFlag As String = ""
        Public SignatureAcquireFlag As String = ""
        Public TipRequestFlag As String = ""
    End Class
    Public Class Original
    End Class
    Public Class MultiMerchant
        Public Id As String = ""
        Public Name As String = ""
    End Class
    Public Class FleetCard
        Public Odometer As String = ""
        Public VehicleNumber As String = ""
        Public JobNumber As String = ""
        Public DriverId As String = ""
        Public EmployeeNumber As String = ""
        Public LicenseNumber As String = ""
        Public JobId As String = ""
        Public DepartmentNumber As String = ""
        Public CustomerData As String = ""
        Public UserId As String = ""
        Public VehicleId As String = ""
        Public FleetPromptCode As String = ""
    End Class
    Public Class CheckRsp
    End Class
    Public Class CashierRsp
    End Class
    Public Class HostRsp
        Public HostResponseCode As String = ""
        Public HostResponseMessage As String = ""
        Public AuthCode As String = ""
        Public HostRefNum As String = ""
        Public TraceNumber As String = ""
        Public BatchNumber As String = ""
        Public TransactionIdentifier As String = ""
        Public GatewayTransactionID As String = ""
        Public HostDetailedMessage As String = ""
        Public TransactionIntegrityClass As String = ""
    End Class
    Public Class AmountRsp
        Public ApproveAmount As String = ""
        Public AmountDue As String = ""
        Public TipAmount As String = ""
        Public CashBackAmount As String = ""
        Public MerchantFee As String = ""
        Public TaxAmount As String = ""
        Public Balance1 As String = ""
        Public Balance2 As String = ""
        Public ServiceFee As String = ""
        Public TransactionRemainingAmount As String = ""
    End Class
    ''' <summary>Account holds the card's last four digits; CardType 1 Visa, 2 MasterCard, 3 Amex, 4 Discover.</summary>
    Public Class AccountRsp
        Public Account As String = ""
        Public EntryMode As String = ""
        Public ExpireDate As String = ""
        Public EbtType As String = ""
        Public VoucherNumber As String = ""
        Public NewAccountNo As String = ""
        Public CardType As String = ""
        Public CardHolder As String = ""
        Public CvdApprovalCode As String = ""
        Public CvdMessage As String = ""
        Public CardPresentIndicator As String = ""
        Public GiftCardType As String = ""
        Public DebitAccountType As String = ""
    End Class
    ''' <summary>RefNum is the terminal's record number in its open batch; TimeStamp is yyyyMMddHHmmss.</summary>
    Public Class TraceRsp
        Public RefNum As String = ""
        Public EcrRefNum As String = ""
        Public TimeStamp As String = ""
        Public InvoiceNumber As String = ""
    End Class
    Public Class AvsRsp
        Public AvsApprovalCode As String = ""
        Public AvsMessage As String = ""
        Public ZipCode As String = ""
        Public Address1 As String = ""
        Public Address2 As String = ""
    End Class
    Public Class CommercialRsp
        Public PoNumber As String = ""
        Public CustomerCode As String = ""
        Public TaxExempt As String = ""
        Public TaxExemptID As String = ""
        Public MerchantTaxID As String = ""
        Public DestinationZipCode As String = ""
        Public ProductDescription As String = ""
    End Class
    Public Class MotoECommerceRsp
        Public Mode As String = ""
        Public TransactionType As String = ""
        Public SecureType As String = ""
        Public OrderNumber As String = ""
        Public Installments As String = ""
        Public CurrentInstallment As String = ""
    End Class
    Public Class VasRsp
        Public VasCode As String = ""
        Public VasData As String = ""
        Public NdefData As String = ""
    End Class
    Public Class TorRsp
        Public RecordType As String = ""
        Public ReversalTimeStamp As String = ""
        Public HostResponseCode As String = ""
        Public HostResponseMessage As String = ""
        Public HostRefNum As String = ""
        Public GatewayTransactionID As String = ""
        Public OrigAmount As String = ""
        Public MaskedPan As String = ""
        Public BatchNo As String = ""
        Public ReversalAuthCode As String = ""
        Public OrigTransDateTime As String = ""
        Public OrigTransAuthCode As String = ""
        Public OrigTransType As Integer = -1
    End Class
    Public Class CardInfo
        Public CardBin As String = ""
        Public NewCardBin As String = ""
        Public ProgramType As String = ""
    End Class
    ''' <summary>Sn is the serial of the terminal that answered.</summary>
    Public Class PaymentTransInfo
        Public DiscountAmount As String = ""
        Public ChargedAmount As String = ""
        Public SignatureStatus As String = ""
        Public Fps As String = ""
        Public FpsSignature As String = ""
        Public FpsReceipt As String = ""
        Public Token As String = ""
        Public HRef As String = ""
        Public Sn As String = ""
        Public SettlementDate As String = ""
        Public HostEchoData As String = ""
        Public PinStatusNum As String = ""
        Public ValidationCode As String = ""
        Public UserLanguageStatus As String = ""
        Public GlobalUid As String = ""
        Public OrigTip As String = ""
        Public EdcType As String = ""
        Public PrintLine1 As String = ""
        Public PrintLine2 As String = ""
        Public PrintLine3 As String = ""
        Public PrintLine4 As String = ""
        Public PrintLine5 As String = ""
        Public EwicBenefitExpd As String = ""
        Public EwicBalance As String = ""
        Public EwicDetail As String = ""
        Public ReverseAmount As String = ""
        Public ReversalStatus As String = ""
        Public TokenSerialNum As String = ""
        Public SignatureData As String = ""
        Public AddlRspDataInfo As String = ""
    End Class
    Public Class PaymentEmvTag
        Public Tc As String = ""
        Public Tvr As String = ""
        Public Aid As String = ""
        Public Tsi As String = ""
        Public Atc As String = ""
        Public AppLabel As String = ""
        Public AppPreferName As String = ""
        Public Iad As String = ""
        Public Arc As String = ""
        Public Cid As String = ""
        Public Cvm As String = ""
        Public Arqc As String = ""
        Public Ac As String = ""
        Public Aip As String = ""
        Public Avn As String = ""
        Public IssuerAuthData As String = ""
        Public Cdol2 As String = ""
        Public Hred As String = ""
        Public TacDefault As String = ""
        Public TacDenial As String = ""
        Public TacOnline As String = ""
        Public IacDefault As String = ""
        Public IacDenial As String = ""
        Public IacOnline As String = ""
        Public Auc As String = ""
    End Class
End Namespace

' Stands in for the POSLink2 SDK's constants (PAX card terminal): the transaction types and the
' EDC (card kind) types that PosLinkTerminal sends and reads back.
Namespace POSLink2.Const
    Public Enum TransType
        UNKNOWN
        SALE
        [RETURN]
        AUTH
        POST_AUTH
        FORCE_AUTH
        ADJUST
        WITHDRAWAL
        ACTIVATE
        ISSUE
        RELOAD
        CASH_OUT
        DEACTIVATE
        REPLACE
        MERGE
        REPORT_LOST
        VOID
        VOID_SALE
        VOID_RETURN
        VOID_AUTH
        VOID_POST_AUTH
        VOID_FORCE_AUTH
        VOID_WITHDRAWAL
        INQUIRY
        VERIFY
        REACTIVATE
        FORCED_ISSUE
        FORCED_ADD
        UNLOAD
        RENEW
        GET_CONVERT_DETAIL
        CONVERT
        TOKENIZE
        INCREMENTAL_AUTH
        BALANCE_WITH_LOCK
        REDEMPTION_WITH_LOCK
        REWARDS
        REENTER
        TRANSACTION_ADJUSTMENT
        REVERSAL
    End Enum

    ''' <summary>ALL (the default) puts no filter on a report; a payment is CREDIT or DEBIT.</summary>
    Public Enum EdcType
        ALL
        CREDIT
        DEBIT
    End Enum
End Namespace

' Computes the next gift-card invoice number from the credit-card transaction table, and derives
' the SQL Server executable path from its data folder. The invoice query reads the largest invoice
' number in the current time window, then maps it into a range starting at 9001.
Imports velmeTia.cloud

Partial Public Class dbService
#Region "Retail Store"

    Public Function getGiftCardInvoiceNoFromCreditCardTran() As Double

        Dim invoiceNo As Double
        Dim dbConn As System.Data.Common.DbConnection = DBfactory.CreateConnection
        dbConn.ConnectionString = trnConString
        Dim cmd As System.Data.Common.DbCommand = dbConn.CreateCommand
        cmd.Connection = dbConn
        cmd.CommandType = CommandType.Text
        ' The two ? placeholders are positional, so the start-time parameter must be added before
        ' the end-time parameter.
        cmd.CommandText = "SELECT max([orderInvoiceNo]) as invoiceNo FROM [creditCardTran] where transactionTime between ? and ?"
        cmdParameterAdd("@transactionTime", DbType.DateTime, takeOrderFunction.getRstStartTime(System.DateTime.Now), cmd)
        cmdParameterAdd("@transactionTime1", DbType.DateTime, takeOrderFunction.getRstEndTime(System.DateTime.Now), cmd)
        Dim dr As System.Data.Common.DbDataReader
        Dim cnStatus = dbConn.State
        Try
            If dbConn.State = ConnectionState.Closed Then
                dbConn.Open()
            End If
            qualifyParameterDBCommand(cmd)
            dr = cmd.ExecuteReader(CommandBehavior.Default)
            While dr.Read()
                If Convert.IsDBNull(dr("invoiceNo")) = True Then
                    invoiceNo = 0
                Else
                    invoiceNo = dr("invoiceNo")
                End If
            End While
            dr.Close()
        Catch ex As Exception
            ' -1 marks a failed query, so the mapping below returns 0 instead of an invoice
            ' number.
            invoiceNo = -1
            displayError(ex, errorType.application, True, "", True)
        Finally
            ' cnStatus was read before Open, so the connection is closed only when this method
            ' opened it.
            If cnStatus = ConnectionState.Closed Then
                dbConn.Close()
            End If
        End Try
        ' Example: a maximum of 9005 gives 9006, and 9000 gives 9001. No rows, NULL or 120 give
        ' 9001, and an error gives 0.
        If invoiceNo = -1 Then
            invoiceNo = 0
        ElseIf invoiceNo >= 9000 Then
            invoiceNo = CInt(invoiceNo) + 1
        ElseIf invoiceNo = 0 Or invoiceNo <= 9000 Then
            invoiceNo = 9001
        End If
        Return invoiceNo
    End Function
#End Region

#Region "MSSQL Server Excution path "
    Public Function getMSSSQLservrExePath()
        Dim sqlservrPath As String = "\Binn\sqlservr.exe"
        Dim currentMSSQLDataFolder As String = getCurrentMSSQLDataFolder()
        ' Keeps the text before the last "\DATA", so "C:\S\MSSQL\DATA" becomes "C:\S\MSSQL" and
        ' the result is "C:\S\MSSQL\Binn\sqlservr.exe". Without "\DATA", LastIndexOf returns -1
        ' and Substring throws.
        currentMSSQLDataFolder = currentMSSQLDataFolder.Substring(0, currentMSSQLDataFolder.LastIndexOf("\DATA"))
        sqlservrPath = currentMSSQLDataFolder + sqlservrPath
        Return sqlservrPath
    End Function

#End Region


End Class

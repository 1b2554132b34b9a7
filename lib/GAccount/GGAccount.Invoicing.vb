''' <summary>
''' The accounting side of invoicing (GInvoicing): the sales and orders of a contract customer
''' that an invoice takes are linked to it (SaleOperationInvoice, OrderOperationInvoice) and
''' flagged BInvoice; the discount and commission of a contract-discount invoice are flagged on the
''' operations with the invoice code. The UnInvoicing members take an invoice back.
''' </summary>
Partial Public Class GGAccount

    Private FilterResult As GMDBResultSet

    ''' <summary>
    ''' Links the customer's sales of the accounting days StartDate to EndDate not yet invoiced
    ''' (restricted to the vouchers of Vouchers, a comma list of SQL strings, when not empty) to
    ''' the invoice. GroupCode is the invoice group, the operations carry none.
    ''' </summary>
    Public Function InvoicingSaleOperation(ByVal CompanyCode As GBString, ByVal InvoiceCode As GBString, ByVal StartDate As GBDate, ByVal EndDate As GBDate, ByVal GroupCode As GBString, ByVal ContractCustomerCode As GBString, ByVal Vouchers As String) As Boolean
        Return LinkOperations("Sale", CompanyCode, InvoiceCode, StartDate, EndDate, ContractCustomerCode, Vouchers)
    End Function

    Public Function InvoicingOrderOperation(ByVal CompanyCode As GBString, ByVal InvoiceCode As GBString, ByVal StartDate As GBDate, ByVal EndDate As GBDate, ByVal GroupCode As GBString, ByVal ContractCustomerCode As GBString, ByVal Vouchers As String) As Boolean
        Return LinkOperations("Order", CompanyCode, InvoiceCode, StartDate, EndDate, ContractCustomerCode, Vouchers)
    End Function

    Public Function InvoicingDiscountSaleOperation(ByVal CompanyCode As GBString, ByVal InvoiceCode As GBString, ByVal EndDate As GBDate, ByVal GroupCode As GBString, ByVal ContractCustomerCode As GBString, ByVal Vouchers As String) As Boolean
        Return FlagOperations("Sale", "Discount", CompanyCode, InvoiceCode, EndDate, ContractCustomerCode, Vouchers)
    End Function

    Public Function InvoicingDiscountOrderOperation(ByVal CompanyCode As GBString, ByVal InvoiceCode As GBString, ByVal EndDate As GBDate, ByVal GroupCode As GBString, ByVal ContractCustomerCode As GBString, ByVal Vouchers As String) As Boolean
        Return FlagOperations("Order", "Discount", CompanyCode, InvoiceCode, EndDate, ContractCustomerCode, Vouchers)
    End Function

    Public Function InvoicingCommissionSaleOperation(ByVal CompanyCode As GBString, ByVal InvoiceCode As GBString, ByVal EndDate As GBDate, ByVal GroupCode As GBString, ByVal ContractCustomerCode As GBString, ByVal Vouchers As String) As Boolean
        Return FlagOperations("Sale", "Commission", CompanyCode, InvoiceCode, EndDate, ContractCustomerCode, Vouchers)
    End Function

    Public Function InvoicingCommissionOrderOperation(ByVal CompanyCode As GBString, ByVal InvoiceCode As GBString, ByVal EndDate As GBDate, ByVal GroupCode As GBString, ByVal ContractCustomerCode As GBString, ByVal Vouchers As String) As Boolean
        Return FlagOperations("Order", "Commission", CompanyCode, InvoiceCode, EndDate, ContractCustomerCode, Vouchers)
    End Function

    ''' <summary>
    ''' Frees the sales of the invoice again. With GCommit the call is its own transaction.
    ''' </summary>
    Public Function UnInvoicingSaleOperation(ByVal CompanyCode As GBString, ByVal InvoiceCode As GBString, ByVal GCommit As Boolean) As Boolean
        Return UnLinkOperations("Sale", CompanyCode, InvoiceCode, GCommit)
    End Function

    Public Function UnInvoicingOrderOperation(ByVal CompanyCode As GBString, ByVal InvoiceCode As GBString, ByVal GCommit As Boolean) As Boolean
        Return UnLinkOperations("Order", CompanyCode, InvoiceCode, GCommit)
    End Function

    Public Function UnInvoicingDiscountSaleOperation(ByVal CompanyCode As GBString, ByVal InvoiceCode As GBString, ByVal GCommit As Boolean) As Boolean
        Return UnFlagOperations("Sale", "Discount", CompanyCode, InvoiceCode, GCommit)
    End Function

    Public Function UnInvoicingDiscountOrderOperation(ByVal CompanyCode As GBString, ByVal InvoiceCode As GBString, ByVal GCommit As Boolean) As Boolean
        Return UnFlagOperations("Order", "Discount", CompanyCode, InvoiceCode, GCommit)
    End Function

    ''' <summary>
    ''' Starts the walk over the sold permissions of a contract customer in a sale price group
    ''' (SalePermission of its sales); go on with FindNextInvoicingFilter. False when there is none.
    ''' </summary>
    Public Function FindFirstInvoicingFilter(ByVal ContractCustomerCode As GBString, ByVal SalePriceGroupCode As GBString, ByVal Filter As GInvoicingFilter) As Boolean
        Dim Query As String = "SELECT P.SerialNumber, P.PermissionId, S.PriceGroupCode, S.PriceGroupCompanyCode, S.TicketCompanyCode, S.TicketCode, S.TicketUsage, S.Voucher" &
            " FROM SaleOperation S, SalePermission P WHERE P.CompanyCode = S.CompanyCode AND P.CashState_InternalRef = S.CashState_InternalRef" &
            " AND P.SaleOperation_InternalRef = S.InternalRef AND S.ContractCustomerCode = ? AND S.PriceGroupCode = ? ORDER BY P.SerialNumber, P.PermissionId"
        Dim Nbr As Integer
        If Not MDB.ExecuteQueryWithResult(Query, FilterResult, Nbr, Trim(ContractCustomerCode.Value), Trim(SalePriceGroupCode.Value)) Then Return False
        Return ReadFilter(Filter)
    End Function

    Public Function FindNextInvoicingFilter(ByVal Filter As GInvoicingFilter) As Boolean
        If FilterResult Is Nothing Then Return False
        FilterResult.MoveNext()
        Return ReadFilter(Filter)
    End Function

    Private Function ReadFilter(ByVal Filter As GInvoicingFilter) As Boolean
        If FilterResult.EOF Then
            FilterResult.Close()
            FilterResult = Nothing
            Return False
        End If
        With FilterResult.rdoColumns
            Filter.SerialNumber.SQLToVB(.Item("SerialNumber").Value)
            Filter.PermissionId.SQLToVB(.Item("PermissionId").Value)
            Filter.SalePriceGroup_Code.SQLToVB(.Item("PriceGroupCode").Value)
            Filter.SalePriceGroup_CompanyCode.SQLToVB(.Item("PriceGroupCompanyCode").Value)
            Filter.TicketCompanyCode.SQLToVB(.Item("TicketCompanyCode").Value)
            Filter.TicketCode.SQLToVB(.Item("TicketCode").Value)
            Filter.Usage = CShort(.Item("TicketUsage").Value)
            Filter.Voucher.SQLToVB(.Item("Voucher").Value)
        End With
        Return True
    End Function

    ''' <summary>
    ''' The operations (table Sale or Order) of the customer on the accounting days up to EndDate
    ''' (from StartDate when given) not yet invoiced, as a condition on S (the operation).
    ''' </summary>
    Private Function OpenOperations(ByVal Kind As String, ByVal StartDate As GBDate, ByVal Vouchers As String) As String
        Dim Where As String = " FROM " & Kind & "Operation S, CashState CS WHERE CS.CompanyCode = S.CompanyCode AND CS.InternalRef = S.CashState_InternalRef" &
            " AND S.CompanyCode = ? AND S.ContractCustomerCode = ? AND CS.AccountingDate <= ?"
        If StartDate IsNot Nothing Then Where &= " AND CS.AccountingDate >= ?"
        If Vouchers <> "" Then Where &= " AND S.Voucher IN (" & Vouchers & ")"
        Return Where
    End Function

    Private Function LinkOperations(ByVal Kind As String, ByVal CompanyCode As GBString, ByVal InvoiceCode As GBString, ByVal StartDate As GBDate, ByVal EndDate As GBDate, ByVal ContractCustomerCode As GBString, ByVal Vouchers As String) As Boolean
        Dim Company As String = Trim(CompanyCode.Value), Code As String = Trim(InvoiceCode.Value)
        Dim Query As String = "INSERT INTO " & Kind & "OperationInvoice (" & Kind & "Operation_CompanyCode, " & Kind & "Operation_CashStateRef, " & Kind & "Operation_InternalRef, Invoice_CompanyCode, Invoice_Code)" &
            " SELECT S.CompanyCode, S.CashState_InternalRef, S.InternalRef, ?, ?" & OpenOperations(Kind, StartDate, Vouchers) & " AND S.BInvoice = 0"
        Dim OK As Boolean = MDB.ExecuteQuery(Query, Company, Code, Company, Trim(ContractCustomerCode.Value), EndDate.Value, StartDate.Value)
        If OK Then
            OK = MDB.ExecuteQuery("UPDATE " & Kind & "Operation SET BInvoice = 1 WHERE EXISTS (SELECT 1 FROM " & Kind & "OperationInvoice L WHERE L." & Kind & "Operation_CompanyCode = " & Kind & "Operation.CompanyCode" &
                " AND L." & Kind & "Operation_CashStateRef = " & Kind & "Operation.CashState_InternalRef AND L." & Kind & "Operation_InternalRef = " & Kind & "Operation.InternalRef" &
                " AND L.Invoice_CompanyCode = ? AND L.Invoice_Code = ?)", Company, Code)
        End If
        Return OK
    End Function

    Private Function UnLinkOperations(ByVal Kind As String, ByVal CompanyCode As GBString, ByVal InvoiceCode As GBString, ByVal GCommit As Boolean) As Boolean
        Dim Company As String = Trim(CompanyCode.Value), Code As String = Trim(InvoiceCode.Value)
        Dim OK As Boolean = True
        If GCommit Then OK = MDB.BeginTransaction()
        If OK Then
            OK = MDB.ExecuteQuery("UPDATE " & Kind & "Operation SET BInvoice = 0 WHERE EXISTS (SELECT 1 FROM " & Kind & "OperationInvoice L WHERE L." & Kind & "Operation_CompanyCode = " & Kind & "Operation.CompanyCode" &
                " AND L." & Kind & "Operation_CashStateRef = " & Kind & "Operation.CashState_InternalRef AND L." & Kind & "Operation_InternalRef = " & Kind & "Operation.InternalRef" &
                " AND L.Invoice_CompanyCode = ? AND L.Invoice_Code = ?)", Company, Code)
        End If
        If OK Then OK = MDB.ExecuteQuery("DELETE FROM " & Kind & "OperationInvoice WHERE Invoice_CompanyCode = ? AND Invoice_Code = ?", Company, Code)
        If GCommit Then MDB.EndTransaction(OK)
        Return OK
    End Function

    ''' <summary>
    ''' Writes the invoice code into the Discount or Commission invoice column of the customer's
    ''' operations up to EndDate that have none yet.
    ''' </summary>
    Private Function FlagOperations(ByVal Kind As String, ByVal Flag As String, ByVal CompanyCode As GBString, ByVal InvoiceCode As GBString, ByVal EndDate As GBDate, ByVal ContractCustomerCode As GBString, ByVal Vouchers As String) As Boolean
        Dim Query As String = "UPDATE " & Kind & "Operation SET " & Flag & "InvoiceCode = ? WHERE " & Flag & "InvoiceCode IS NULL AND EXISTS (SELECT 1" & OpenOperations(Kind, Nothing, Vouchers) &
            " AND S.CashState_InternalRef = " & Kind & "Operation.CashState_InternalRef AND S.InternalRef = " & Kind & "Operation.InternalRef)"
        Return MDB.ExecuteQuery(Query, Trim(InvoiceCode.Value), Trim(CompanyCode.Value), Trim(ContractCustomerCode.Value), EndDate.Value)
    End Function

    Private Function UnFlagOperations(ByVal Kind As String, ByVal Flag As String, ByVal CompanyCode As GBString, ByVal InvoiceCode As GBString, ByVal GCommit As Boolean) As Boolean
        Dim OK As Boolean = True
        If GCommit Then OK = MDB.BeginTransaction()
        If OK Then OK = MDB.ExecuteQuery("UPDATE " & Kind & "Operation SET " & Flag & "InvoiceCode = NULL WHERE CompanyCode = ? AND " & Flag & "InvoiceCode = ?", Trim(CompanyCode.Value), Trim(InvoiceCode.Value))
        If GCommit Then MDB.EndTransaction(OK)
        Return OK
    End Function

End Class

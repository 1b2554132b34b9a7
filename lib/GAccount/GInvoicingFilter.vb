''' <summary>
''' A permission sold to a contract customer (its card serial number and permission id with the
''' sale's ticket, usage, voucher and sale price group), read by GGAccount.FindFirst/NextInvoicingFilter.
''' </summary>
Public Class GInvoicingFilter
    Public SerialNumber As New GBString
    Public PermissionId As New GBString
    Public SalePriceGroup_Code As New GBString
    Public SalePriceGroup_CompanyCode As New GBString
    Public TicketCompanyCode As New GBString
    Public TicketCode As New GBString
    Public Usage As Short
    Public Voucher As New GBString
End Class

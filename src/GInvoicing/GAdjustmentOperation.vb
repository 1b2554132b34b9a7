Option Strict Off
Option Explicit On
''' <summary>
''' An adjustment booked for a contract customer and group on an accounting date, taken into the
''' next invoice of its period (AdjustmentOperation). Storage is done by GGlobal.MInvoice.
''' </summary>
Public Class GAdjustmentOperation
    Public CompanyCode As New GBasic.GBString
    Public InternalRef As Double
    Public ContractCustomerCode As New GBasic.GBString
    Public GroupCode As New GBasic.GBString
    Public AccountingDate As New GBasic.GBDate
    Public Reference As New GBasic.GBString
    Public Label As New GBasic.GBString
    Public TaxRate As New GBasic.GBDouble
    Public Amount As New GBasic.GBDouble
    Public Voucher As New GBasic.GBString
    Public Invoice_CompanyCode As New GBasic.GBString
    Public Invoice_Code As New GBasic.GBString
    Public CurrencyCode As New GBasic.GBString
    Public TaxCode As New GBasic.GBString
End Class

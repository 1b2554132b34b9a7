Option Strict Off
Option Explicit On
''' <summary>
''' One row of a validated invoice still to adjust: its quantity and amount summed per unit price
''' and tax rate (read by GMInvoice.FindFirst/NextAdjBedContractbycustomer).
''' </summary>
Public Class GAdjBedContract
    Public CompanyCode As New GBasic.GBString
    Public Invoice_Code As New GBasic.GBString
    Public IType As GDeclaration.EInvoiceType
    Public Quantity As New GBasic.GBDouble
    Public UnitPrice As New GBasic.GBDouble
    Public TaxRate As New GBasic.GBDouble
    Public Amount As New GBasic.GBDouble
    Public ContractCustomer_CompanyCode As New GBasic.GBString
    Public ContractCustomer_Code As New GBasic.GBString
    Public Adjustment As New GBasic.GBBoolean
End Class

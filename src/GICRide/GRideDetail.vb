' Holds one ride detail line as public fields, with no behavior of its own.
Option Strict Off
Option Explicit On

Public Class GRideDetail
  '
  Public RideDate As New GBasic.GBDate
  Public TicketCode As New GBasic.GBString
  Public MinUnit As Short
  Public Usage As Short
  Public Label As New GBasic.GBString
  Public TaxRate As New GBasic.GBDouble
  Public Amount As New GBasic.GBDouble
  Public SerialNumber As New GBasic.GBString
  Public PermissionId As New GBasic.GBString
  ''' <summary>
  ''' These two fields together identify a price group, by company code and by code.
  ''' </summary>
  Public ValPriceGroup_CompanyCode As New GBasic.GBString
  Public ValPriceGroup_Code As New GBasic.GBString

  Public Voucher As New GBasic.GBString
  Public InvoiceDetail_Num As Integer
  '
End Class

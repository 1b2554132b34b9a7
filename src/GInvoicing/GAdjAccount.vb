Option Strict Off
Option Explicit On
''' <summary>
''' The ticket on which adjustments of a commission type and tax code are booked (AdjAccount).
''' Storage is done by GGlobal.MInvoice.
''' </summary>
Public Class GAdjAccount
    Public CompanyCode As New GBasic.GBString
    Public CType_Renamed As GDeclaration.ECommissionType
    Public TaxCode As New GBasic.GBString
    Public TicketCode As New GBasic.GBString
    Public TicketMinUnit As Short
End Class

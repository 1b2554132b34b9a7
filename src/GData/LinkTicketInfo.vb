''' <summary>
''' Plain record of public fields for codes, a label, unit price, tax rate and quantity, with no
''' logic.
''' </summary>
Public Class LinkTicketInfo

	Public CompanyCode As String
	Public Code As String
	Public MinUnit As Short
	Public Usage As Short
	Public Label As String
	Public UnitPrice As Double
	Public TaxRate As Double
	Public Quantity As Integer


End Class

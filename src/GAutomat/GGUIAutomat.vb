' Bundles the company code and label with cash desk model, cashier and cash desk objects, all
' created with the instance.
Option Explicit On

Friend Class GGUIAutomat
	Public CompanyCode As New GBasic.GBString
	Public CompanyLabel As New GBasic.GBString
	Public CashDeskModel As New GData.GCashDeskModel
	Public Cashier As New GData.GCashier
	Public CashDesk As New GData.GCashDesk
End Class

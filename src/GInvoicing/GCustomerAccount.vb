' Holds one contract customer's invoice, payment, credit, balance, guarantee and sale totals as
' GBasic wrapper objects, each created at construction so none starts as Nothing.
Option Strict Off
Option Explicit On

''' <summary>
''' COM clients create this class through the ProgId given here.
''' </summary>
<System.Runtime.InteropServices.ProgId("GCustomerAccount_NET.GCustomerAccount")> Public Class GCustomerAccount
	
	Public ContractCustomerCode As New GBasic.GBString
	Public ContractCustomerName As New GBasic.GBString
	Public InvoiceAmount As New GBasic.GBDouble
	Public PaymentAmount As New GBasic.GBDouble
	Public CreditAmount As New GBasic.GBDouble
	Public Balance As New GBasic.GBDouble
	Public Guarantee As New GBasic.GBDouble
	Public SaleAmount As New GBasic.GBDouble

	Private Sub Class_Terminate_Renamed()
		ContractCustomerCode = Nothing
		ContractCustomerName = Nothing
		InvoiceAmount = Nothing
		PaymentAmount = Nothing
		CreditAmount = Nothing
		Balance = Nothing
		Guarantee = Nothing
		SaleAmount = Nothing
	End Sub
	
End Class

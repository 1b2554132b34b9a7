' Plain data record of public fields, mostly GBasic wrapper objects created along with each
' instance. It holds string and double values plus a quantity, a usage code and an operation type.
' GCollectionGControlDetail holds typed lists of these records.
Option Strict Off
Option Explicit On 

Imports GData.GConstante
''' <summary>
''' The ProgId gives the class a COM registration name.
''' </summary>
<System.Runtime.InteropServices.ProgId("GControlDetail_NET.GControlDetail")> Public Class GControlDetail
	Public GroupCode As New GBasic.GBString
	Public ContractCustomerCode As New GBasic.GBString
	Public ContractCustomerName As New GBasic.GBString
	Public Voucher As New GBasic.GBString
	Public UserCode As New GBasic.GBString
	Public CashDeskCode As New GBasic.GBString
    Public CashDeskModelCode As New GBasic.GBString
	Public TicketCode As New GBasic.GBString
    Public TicketUsage As Short
	Public TicketLabel As New GBasic.GBString
	Public PriceGroupCode As New GBasic.GBString
	Public UnitPrice As New GBasic.GBDouble
    Public Quantity As Integer
	Public Amount As New GBasic.GBDouble
    Public TermAmount As New GBasic.GBDouble
    Public SaleAmount As New GBasic.GBDouble
    Public OperationType As GDeclaration.EControlDetailType

    ''' <summary>
    ''' Sets each wrapper field to Nothing. The value-type fields TicketUsage, Quantity and
    ''' OperationType are left as they are.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
		GroupCode = Nothing
		ContractCustomerCode = Nothing
		ContractCustomerName = Nothing
		Voucher = Nothing
		UserCode = Nothing
		CashDeskCode = Nothing
		CashDeskModelCode = Nothing
		TicketCode = Nothing
		TicketLabel = Nothing
		UnitPrice = Nothing
		Amount = Nothing
		TermAmount = Nothing
		SaleAmount = Nothing
		PriceGroupCode = Nothing
	End Sub
	
End Class

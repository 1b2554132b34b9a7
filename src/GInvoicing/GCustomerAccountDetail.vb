' Holds one operation line of a contract customer's account, with its date, code, amount,
' remaining payment and references, as GBasic wrappers created at construction.
Option Strict Off
Option Explicit On

Public Class GCustomerAccountDetail
	Inherits Object

	Public ContractCustomerCode As New GBasic.GBString
	Public ContractCustomerName As New GBasic.GBString
	Public OperationDate As New GBasic.GBDate
	Public OperationCode As New GBasic.GBString
	''' <summary>
	''' This enum and Section are plain values, not wrappers, so they start at zero.
	''' </summary>
	Public OperationType As GDeclaration.ECustomerAccountDetailType
	Public Amount As New GBasic.GBDouble
	Public PaymentAmountRest As New GBasic.GBDouble
	Public SaleAmount As New GBasic.GBDouble
	Public ExternalRef As New GBasic.GBString
	Public Comment As New GBasic.GBString
	Public Credit As New GBasic.GBBoolean
	Public Section As Byte

End Class

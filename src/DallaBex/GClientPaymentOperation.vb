' Holds one client payment operation as wrapper-typed fields and passes it to the MPaymentClient
' module to insert, update, delete and link extra information records. AddNew and Update first
' check that the company code, cash state reference and operation date are filled in. When a check
' fails, an error is recorded through GGCI.Error.Init and MPaymentClient is not called. The link
' lookups come as a FindFirst/FindNext pair and are meant to be called in that order.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports GBasic
Imports GBasic.GBString
Imports GBasic.GBDouble
Imports GBasic.GBDate
''' <summary>
''' The ProgId attribute gives COM callers a fixed program identifier for this class.
''' </summary>
<ProgId("GClientPaymentOperation_NET.GClientPaymentOperation")> Public Class GClientPaymentOperation
	'local variable(s) to hold property value(s)
	Private mvarCompanyCode As New GBString 'local copy
	Private mvarCashState_InternalRef As New GBString 'local copy
	''' <summary>
	''' Unlike most fields, InternalRef, TransactionCode and OperationType are plain value types
	''' with no null state, so they start at 0 or EOAvoir.
	''' </summary>
	Private mvarInternalRef As Double 'local copy
	Private mvarAccountingDate As New GBDate 'local copy
	Private mvarTransactionCode As Integer 'local copy
	Private mvarOperationDate As New GBDate 'local copy
	Private mvarOperationType As GSale.GDeclaration.EOperation
	Private mvarPaymentTypeCode As New GBString 'local copy
	Private mvarMainCurrencyCode As New GBString 'local copy
	Private mvarAmount As New GBDouble 'local copy
	Private mvarDifference As New GBDouble 'local copy
	Private mvarCurrencyCode As New GBString 'local copy
	Private mvarCurrencyAmount As New GBDouble 'local copy
	Private mvarContractCustomerCompanyCode As New GBString 'local copy
	Private mvarContractCustomerCode As New GBString 'local copy
	Private mvarVoucher As New GBString 'local copy
	Private mvarClientCompanyCode As New GBString 'local copy
	Private mvarClientCode As New GBString 'local copy
	''' <summary>
	''' As in the other properties, Get hands out the stored wrapper instance and Set replaces it,
	''' so changes made through the returned object reach this operation.
	''' </summary>
	Public Property Companycode() As GBasic.GBString
		Get 
			Companycode = mvarCompanyCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarCompanyCode = Value
		End Set
	End Property

	Public Property CashState_InternalRef() As GBasic.GBString
		Get 
			CashState_InternalRef = mvarCashState_InternalRef
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarCashState_InternalRef = Value
		End Set
	End Property
	
	Public Property InternalRef() As Double
		Get 
			InternalRef = mvarInternalRef
		End Get
		Set(ByVal Value As Double)
			mvarInternalRef = Value
		End Set
	End Property
	
	Public Property AccountingDate() As GBasic.GBDate
		Get 
			AccountingDate = mvarAccountingDate
		End Get
		Set(ByVal Value As GBasic.GBDate)
			mvarAccountingDate = Value
		End Set
	End Property
	
	Public Property TransactionCode() As Integer
		Get 
			TransactionCode = mvarTransactionCode
		End Get
		Set(ByVal Value As Integer)
			mvarTransactionCode = Value
		End Set
	End Property
	
	Public Property OperationDate() As GBasic.GBDate
		Get 
			OperationDate = mvarOperationDate
		End Get
		Set(ByVal Value As GBasic.GBDate)
			mvarOperationDate = Value
		End Set
	End Property
	
	Public Property OperationType() As GSale.GDeclaration.EOperation
		Get 
			OperationType = mvarOperationType
		End Get
		Set(ByVal Value As GSale.GDeclaration.EOperation)
			mvarOperationType = Value
		End Set
	End Property
	
	Public Property PaymentTypeCode() As GBasic.GBString
		Get 
			PaymentTypeCode = mvarPaymentTypeCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarPaymentTypeCode = Value
		End Set
	End Property
	
	Public Property MainCurrencyCode() As GBasic.GBString
		Get 
			MainCurrencyCode = mvarMainCurrencyCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarMainCurrencyCode = Value
		End Set
	End Property
	
	Public Property Amount() As GBasic.GBDouble
		Get 
			Amount = mvarAmount
		End Get
		Set(ByVal Value As GBasic.GBDouble)
			mvarAmount = Value
		End Set
	End Property
	
	Public Property Difference() As GBasic.GBDouble
		Get 
			Difference = mvarDifference
		End Get
		Set(ByVal Value As GBasic.GBDouble)
			mvarDifference = Value
		End Set
	End Property
	
	Public Property CurrencyCode() As GBasic.GBString
		Get 
			CurrencyCode = mvarCurrencyCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarCurrencyCode = Value
		End Set
	End Property
	
	Public Property CurrencyAmount() As GBasic.GBDouble
		Get 
			CurrencyAmount = mvarCurrencyAmount
		End Get
		Set(ByVal Value As GBasic.GBDouble)
			mvarCurrencyAmount = Value
		End Set
	End Property
	
	Public Property ContractCustomerCompanyCode() As GBasic.GBString
		Get 
			ContractCustomerCompanyCode = mvarContractCustomerCompanyCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarContractCustomerCompanyCode = Value
		End Set
	End Property
	
	Public Property ContractCustomerCode() As GBasic.GBString
		Get 
			ContractCustomerCode = mvarContractCustomerCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarContractCustomerCode = Value
		End Set
	End Property
	
	Public Property Voucher() As GBasic.GBString
		Get 
			Voucher = mvarVoucher
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarVoucher = Value
		End Set
	End Property
	
	Public Property ClientCompanyCode() As GBasic.GBString
		Get 
			ClientCompanyCode = mvarClientCompanyCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarClientCompanyCode = Value
		End Set
	End Property
	
	Public Property ClientCode() As GBasic.GBString
		Get 
			ClientCode = mvarClientCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarClientCode = Value
		End Set
	End Property
	
	''' <summary>
	''' Inside this method, the name InternalRef refers to the ByRef parameter, which hides the
	''' property. The caller's value is what gets passed to MPaymentClient.
	''' </summary>
	Public Function LinkClientPaymentMoreInfo(ByRef MoreInfoCompanyCode As GBasic.GBString, ByRef MoreInfoCode As GBasic.GBString, ByRef InternalRef As Double, ByRef Info As GBasic.GBString, ByRef GCommit As Boolean) As Boolean
		LinkClientPaymentMoreInfo = MPaymentClient.LinkClientPaymentMoreInfo(Me, MoreInfoCompanyCode, MoreInfoCode, InternalRef, Info, GCommit)
	End Function
	
	Public Function UnLinkClientPaymentMoreInfo(ByRef MoreInfoCompanyCode As GBasic.GBString, ByRef MoreInfoCode As GBasic.GBString, ByRef GCommit As Boolean) As Boolean
		UnLinkClientPaymentMoreInfo = MPaymentClient.UnLinkClientPaymentMoreInfo(Me, MoreInfoCompanyCode, MoreInfoCode, GCommit)
	End Function
	
	''' <summary>
	''' Passes only this operation and the commit flag, so MPaymentClient chooses which links to
	''' remove from this object's fields.
	''' </summary>
	Public Function DeleteAllLinkClientPaymentMoreInfo(ByRef GCommit As Boolean) As Boolean
		DeleteAllLinkClientPaymentMoreInfo = MPaymentClient.DeleteAllLinkClientPaymentMoreInfo(Me, GCommit)
	End Function
	
	''' <summary>
	''' Starts a lookup of links for this operation. The three ByRef arguments may be filled with
	''' the first match, and the Boolean result comes from MPaymentClient.
	''' </summary>
	Public Function FindFirstLinkClientPaymentMoreInfo(ByRef MoreInfoCompanyCode As GBasic.GBString, ByRef MoreInfoCode As GBasic.GBString, ByRef Info As GBasic.GBString) As Boolean
		FindFirstLinkClientPaymentMoreInfo = MPaymentClient.FindFirstLinkClientPaymentMoreInfo(Me, MoreInfoCompanyCode, MoreInfoCode, Info)
	End Function
	
	''' <summary>
	''' Receives no reference to this operation, so it continues from state kept inside
	''' MPaymentClient. Call FindFirstLinkClientPaymentMoreInfo before it.
	''' </summary>
	Public Function FindNextLinkClientPaymentMoreInfo(ByRef MoreInfoCompanyCode As GBasic.GBString, ByRef MoreInfoCode As GBasic.GBString, ByRef Info As GBasic.GBString) As Boolean
		FindNextLinkClientPaymentMoreInfo = MPaymentClient.FindNextLinkClientPaymentMoreInfo(MoreInfoCompanyCode, MoreInfoCode, Info)
	End Function
	
	''' <summary>
	''' Validation runs first, and MPaymentClient.AddNewClientPaymentOperation is called only when
	''' it passes. The result is False on either kind of failure.
	''' </summary>
	Public Function AddNew(ByRef GCommit As Boolean) As Boolean
		Dim ok As Boolean
		AddNew = True
		
		ok = ValidateAddNew()
		If ok Then ok = MPaymentClient.AddNewClientPaymentOperation(Me, GCommit)
		AddNew = ok
	End Function
	
	''' <summary>
	''' ValidateDelete always returns True, so every call reaches
	''' MPaymentClient.DeleteClientPaymentOperation.
	''' </summary>
	Public Function Delete(ByRef GCommit As Boolean) As Boolean
		Dim ok As Boolean
		Delete = True
		
		ok = ValidateDelete()
		If ok Then ok = MPaymentClient.DeleteClientPaymentOperation(Me, GCommit)
		Delete = ok
	End Function
	
	''' <summary>
	''' Checks the same mandatory fields as AddNew before handing the object to MPaymentClient.
	''' </summary>
	Public Function Update(ByRef GCommit As Boolean) As Boolean
		Dim ok As Boolean
		ok = True
		
		ok = ValidateUpdate()
		If ok Then ok = MPaymentClient.UpdateClientPaymentOperation(Me, GCommit)
		Update = ok
	End Function
	
	''' <summary>
	''' Codes run 0 to 3 in declaration order. Mandatory reports only the first three.
	''' </summary>
	Private Enum Error_Renamed
		EMandatoryCompanyCode = 0
		EMandatoryCashStateInternalRef
		EMandatoryOperationDate
		EMandatoryOperationType
	End Enum
	
	''' <summary>
	''' Checks CompanyCode, CashState_InternalRef and OperationDate in that order and records only
	''' the first failure. For a new object with both codes filled in, OperationDate is still null,
	''' so error code 2 is recorded until a date is set.
	''' </summary>
	Private Function Mandatory() As Boolean
		Dim Ok As Boolean
		Ok = True
		
		' This first test needs no Ok guard, because nothing has failed yet.
		If mvarCompanyCode.Value = "" Then
			' The source name recorded with the error is "GPaymentOperation".
			GGCI.Error.Init(MMessage, EGGCDomain.EGGCClientPaymentOperation, Error_Renamed.EMandatoryCompanyCode, EErrorLevel.ELError, "GPaymentOperation", "Mandatory", "", "", 0, "")
			Ok = False
		End If
		If Ok And (mvarCashState_InternalRef.Value = "") Then
			GGCI.Error.Init(MMessage, EGGCDomain.EGGCClientPaymentOperation, Error_Renamed.EMandatoryCashStateInternalRef, EErrorLevel.ELError, "GPaymentOperation", "Mandatory", "", "", 0, "")
			Ok = False
		End If
		If Ok And mvarOperationDate.DateTimeIsNull Then
			GGCI.Error.Init(MMessage, EGGCDomain.EGGCClientPaymentOperation, Error_Renamed.EMandatoryOperationDate, EErrorLevel.ELError, "GPaymentOperation", "Mandatory", "", "", 0, "")
			Ok = False
		End If
		Mandatory = Ok
	End Function
	
	Private Function ValidateDelete() As Boolean
		Dim Ok As Boolean
		Ok = True
		
		ValidateDelete = Ok
	End Function
	
	Private Function ValidateUpdate() As Boolean
		Dim Ok As Boolean
		Ok = True
		
		Ok = Mandatory
		
		ValidateUpdate = Ok
	End Function
	
	Private Function ValidateAddNew() As Boolean
		Dim Ok As Boolean
		Ok = True
		
		Ok = Mandatory
		
		ValidateAddNew = Ok
	End Function

	''' <summary>
	''' Dates and amounts start as explicit nulls rather than zero or the current time, so
	''' OperationDate must be set before AddNew or Update can succeed.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		mvarCompanyCode.Value = ""
		mvarCashState_InternalRef.Value = ""
		mvarInternalRef = 0
		mvarAccountingDate.SetDateTimeNull()
		mvarTransactionCode = 0
		' Defaults to EOAvoir. Mandatory never checks OperationType, so this default is accepted
		' as it is.
		mvarOperationType = GSale.GDeclaration.EOperation.EOAvoir
		mvarOperationDate.SetDateTimeNull()
		mvarPaymentTypeCode.Value = ""
		mvarMainCurrencyCode.Value = ""
		mvarAmount.SetNull()
		mvarDifference.SetNull()
		mvarCurrencyCode.Value = ""
		mvarCurrencyAmount.SetNull()
		mvarContractCustomerCompanyCode.Value = ""
		mvarContractCustomerCode.Value = ""
		mvarVoucher.Value = ""
		mvarClientCompanyCode.Value = ""
		mvarClientCode.Value = ""
	End Sub

	''' <summary>
	''' Runs the field defaults once when the object is created.
	''' </summary>
	Public Sub New()
		Class_Initialize_Renamed()
	End Sub

	''' <summary>
	''' Sets every wrapper field to Nothing. InternalRef, TransactionCode and OperationType are
	''' value types and are not affected.
	''' </summary>
	Private Sub Class_Terminate_Renamed()
		mvarCompanyCode = Nothing
		mvarCashState_InternalRef = Nothing
		mvarAccountingDate = Nothing
		mvarOperationDate = Nothing
		mvarPaymentTypeCode = Nothing
		mvarMainCurrencyCode = Nothing
		mvarAmount = Nothing
		mvarDifference = Nothing
		mvarCurrencyCode = Nothing
		mvarCurrencyAmount = Nothing
		mvarContractCustomerCompanyCode = Nothing
		mvarContractCustomerCode = Nothing
		mvarVoucher = Nothing
		mvarClientCompanyCode = Nothing
		mvarClientCode = Nothing
	End Sub
End Class

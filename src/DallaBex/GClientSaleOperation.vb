' Holds one client sale operation as GBasic wrapper fields behind properties, and hands every
' persistence call to the shared GGlobal.MSaleClient object, passing itself as Me. AddNew and
' Update first run Mandatory, which needs a company code, a cash-state reference and an operation
' date, and call MSaleClient only when that check passes. Delete is always forwarded. The
' constructor creates each wrapper object before Class_Initialize_Renamed writes its starting
' value. The more-info link methods keep no state of their own, so any position between FindFirst
' and FindNext calls lives outside this class.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' The ProgId attribute registers this class for COM clients under the given identifier. Callers
''' set properties, then call AddNew, Update or Delete.
''' </summary>
<ProgId("GClientSaleOperation_NET.GClientSaleOperation")> Public Class GClientSaleOperation
	
	''' <summary>
	''' The GBasic fields are wrappers that can hold null text, dates, doubles or booleans. The
	''' plain Double, Integer and Short fields start at 0 instead.
	''' </summary>
	Private mvarCompanyCode As GBasic.GBString 'local copy
	Private mvarCashState_InternalRef As GBasic.GBString 'local copy
	''' <summary>
	''' InternalRef is a plain Double that starts at 0, and Mandatory does not check it, so AddNew
	''' can send a record whose InternalRef was never set.
	''' </summary>
	Private mvarInternalRef As Double 'local copy
	Private mvarAccountingDate As GBasic.GBDate 'local copy
	Private mvarOperationDate As GBasic.GBDate 'local copy
	''' <summary>
	''' Starts at 0 through Class_Initialize_Renamed. Mandatory does not check it.
	''' </summary>
	Private mvarOperationType As GSale.GDeclaration.EOperation 'local copy
	Private mvarTransactionCode As Integer 'local copy
	Private mvarNumFirstTicket As Integer 'local copy
	Private mvarStartValidityDate As GBasic.GBDate 'local copy
	Private mvarEndValidityDate As GBasic.GBDate 'local copy
	Private mvarAmount As GBasic.GBDouble 'local copy
	Private mvarRateTax As GBasic.GBDouble 'local copy
	Private mvarTicketCompanyCode As GBasic.GBString 'local copy
	Private mvarTicketCode As GBasic.GBString 'local copy
	Private mvarTicketMinUnit As Short 'local copy
	Private mvarTicketUsage As Short 'local copy
	Private mvarTicketLabel As GBasic.GBString 'local copy
	Private mvarTicketQuantity As Short 'local copy
	Private mvarMainCurrencyCode As GBasic.GBString 'local copy
	Private mvarTicketPrice As GBasic.GBDouble 'local copy
	Private mvarNumControlTicket As Integer 'local copy
	Private mvarPriceGroupCompanyCode As GBasic.GBString 'local copy
	Private mvarPriceGroupCode As GBasic.GBString 'local copy
	Private mvarContractCustomerCompanyCode As GBasic.GBString 'local copy
	Private mvarContractCustomerCode As GBasic.GBString 'local copy
	Private mvarVoucher As GBasic.GBString 'local copy
	Private mvarClientCompanyCode As GBasic.GBString 'local copy
	Private mvarClientCode As GBasic.GBString 'local copy
	''' <summary>
	''' These three fields have the same shape as CompanyCode, CashState_InternalRef and
	''' InternalRef, as a second key of that form. Nothing in this class fills or checks them.
	''' </summary>
	Private mvarMSaleOperation_CompanyCode As GBasic.GBString 'local copy
	Private mvarMSaleOperation_CashStateRef As GBasic.GBString 'local copy
	Private mvarMSaleOperation_InternalRef As Double 'local copy
	Private mvarTaxAmount As GBasic.GBDouble 'local copy
	Private mvarOrderCompanyCode As GBasic.GBString 'local copy
	Private mvarOrderCode As GBasic.GBString 'local copy
	''' <summary>
	''' Unlike the other wrapper fields, this one is only ever written through its Value, both in
	''' the Deposit setter and in Class_Initialize_Renamed.
	''' </summary>
	Private mvarDeposit As GBasic.GBBoolean 'local copy
	
	''' <summary>
	''' The getter returns the stored wrapper object, and the setter replaces it with the caller's
	''' object. The other wrapper properties below follow this pattern, except Deposit.
	''' </summary>
	Public Property CompanyCode() As GBasic.GBString
		Get
			CompanyCode = mvarCompanyCode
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
	
	
	Public Property TransactionCode() As Integer
		Get
			TransactionCode = mvarTransactionCode
		End Get
		Set(ByVal Value As Integer)
			mvarTransactionCode = Value
		End Set
	End Property
	
	
	Public Property NumFirstTicket() As Integer
		Get
			NumFirstTicket = mvarNumFirstTicket
		End Get
		Set(ByVal Value As Integer)
			mvarNumFirstTicket = Value
		End Set
	End Property
	
	
	Public Property StartValidityDate() As GBasic.GBDate
		Get
			StartValidityDate = mvarStartValidityDate
		End Get
		Set(ByVal Value As GBasic.GBDate)
			mvarStartValidityDate = Value
		End Set
	End Property
	
	
	Public Property EndValidityDate() As GBasic.GBDate
		Get
			EndValidityDate = mvarEndValidityDate
		End Get
		Set(ByVal Value As GBasic.GBDate)
			mvarEndValidityDate = Value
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
	
	
	Public Property RateTax() As GBasic.GBDouble
		Get
			RateTax = mvarRateTax
		End Get
		Set(ByVal Value As GBasic.GBDouble)
			mvarRateTax = Value
		End Set
	End Property
	
	
	Public Property TicketCompanyCode() As GBasic.GBString
		Get
			TicketCompanyCode = mvarTicketCompanyCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarTicketCompanyCode = Value
		End Set
	End Property
	
	
	Public Property TicketCode() As GBasic.GBString
		Get
			TicketCode = mvarTicketCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarTicketCode = Value
		End Set
	End Property
	
	
	Public Property TicketMinUnit() As Short
		Get
			TicketMinUnit = mvarTicketMinUnit
		End Get
		Set(ByVal Value As Short)
			mvarTicketMinUnit = Value
		End Set
	End Property
	
	
	Public Property TicketUsage() As Short
		Get
			TicketUsage = mvarTicketUsage
		End Get
		Set(ByVal Value As Short)
			mvarTicketUsage = Value
		End Set
	End Property
	
	
	Public Property TicketLabel() As GBasic.GBString
		Get
			TicketLabel = mvarTicketLabel
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarTicketLabel = Value
		End Set
	End Property
	
	
	Public Property TicketQuantity() As Short
		Get
			TicketQuantity = mvarTicketQuantity
		End Get
		Set(ByVal Value As Short)
			mvarTicketQuantity = Value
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
	
	
	Public Property TicketPrice() As GBasic.GBDouble
		Get
			TicketPrice = mvarTicketPrice
		End Get
		Set(ByVal Value As GBasic.GBDouble)
			mvarTicketPrice = Value
		End Set
	End Property
	
	
	Public Property NumControlTicket() As Integer
		Get
			NumControlTicket = mvarNumControlTicket
		End Get
		Set(ByVal Value As Integer)
			mvarNumControlTicket = Value
		End Set
	End Property
	
	
	Public Property PriceGroupCompanyCode() As GBasic.GBString
		Get
			PriceGroupCompanyCode = mvarPriceGroupCompanyCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarPriceGroupCompanyCode = Value
		End Set
	End Property
	
	
	Public Property PriceGroupCode() As GBasic.GBString
		Get
			PriceGroupCode = mvarPriceGroupCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarPriceGroupCode = Value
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
	
	
	Public Property MSaleOperation_CompanyCode() As GBasic.GBString
		Get
			MSaleOperation_CompanyCode = mvarMSaleOperation_CompanyCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarMSaleOperation_CompanyCode = Value
		End Set
	End Property
	
	
	Public Property MSaleOperation_CashStateRef() As GBasic.GBString
		Get
			MSaleOperation_CashStateRef = mvarMSaleOperation_CashStateRef
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarMSaleOperation_CashStateRef = Value
		End Set
	End Property
	
	
	Public Property MSaleOperation_InternalRef() As Double
		Get
			MSaleOperation_InternalRef = mvarMSaleOperation_InternalRef
		End Get
		Set(ByVal Value As Double)
			mvarMSaleOperation_InternalRef = Value
		End Set
	End Property
	
	
	Public Property TaxAmount() As GBasic.GBDouble
		Get
			TaxAmount = mvarTaxAmount
		End Get
		Set(ByVal Value As GBasic.GBDouble)
			mvarTaxAmount = Value
		End Set
	End Property
	
	
	Public Property OrderCompanyCode() As GBasic.GBString
		Get
			OrderCompanyCode = mvarOrderCompanyCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarOrderCompanyCode = Value
		End Set
	End Property
	
	
	Public Property OrderCode() As GBasic.GBString
		Get
			OrderCode = mvarOrderCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarOrderCode = Value
		End Set
	End Property
	
	
	Public Property Deposit() As GBasic.GBBoolean
		Get
			Deposit = mvarDeposit
		End Get
		Set(ByVal Value As GBasic.GBBoolean)
			' Copies only the argument's Value into the GBBoolean created in New, instead of
			' storing the argument itself as the other setters do.
			mvarDeposit.Value = Value.Value
		End Set
	End Property
	
	''' <summary>
	''' Forwards Me and the four ByRef arguments to MSaleClient, so the callee can write the found
	''' link's values back into the caller's variables. The Boolean result comes straight from that
	''' call.
	''' </summary>
	Function FindFirstLinkClientSaleMoreInfo(ByRef MoreInfoCompanyCode As GBasic.GBString, ByRef MoreInfoCode As GBasic.GBString, ByRef Info As GBasic.GBString, ByRef Quantity As Short) As Boolean
        FindFirstLinkClientSaleMoreInfo = GGlobal.MSaleClient.FindFirstLinkClientSaleMoreInfo(Me, MoreInfoCompanyCode, MoreInfoCode, Info, Quantity)
    End Function
	
	''' <summary>
	''' Like FindFirstLinkClientSaleMoreInfo, this keeps no cursor field in this class. Any progress
	''' from one call to the next is held by MSaleClient.
	''' </summary>
	Function FindNextLinkClientSaleMoreInfo(ByRef MoreInfoCompanyCode As GBasic.GBString, ByRef MoreInfoCode As GBasic.GBString, ByRef Info As GBasic.GBString, ByRef Quantity As Short) As Boolean
        FindNextLinkClientSaleMoreInfo = GGlobal.MSaleClient.FindNextLinkClientSaleMoreInfo(Me, MoreInfoCompanyCode, MoreInfoCode, Info, Quantity)
    End Function
	
	''' <summary>
	''' The InternalRef parameter hides the InternalRef property inside this function, so the value
	''' forwarded is the caller's argument, not this operation's own reference. Result starts True,
	''' so the MSaleClient call is always made and its result is returned.
	''' </summary>
	Function LinkClientSaleMoreInfo(ByRef MoreInfoCompanyCode As GBasic.GBString, ByRef MoreInfoCode As GBasic.GBString, ByRef InternalRef As Double, ByRef Info As GBasic.GBString, ByRef Quantity As Short, ByRef NumOrder As Short, ByRef GCommit As Boolean) As Boolean
        Dim Result As Boolean = True
        If Result = True Then
            Result = GGlobal.MSaleClient.LinkClientSaleMoreInfo(Me, MoreInfoCompanyCode, MoreInfoCode, InternalRef, Info, Quantity, NumOrder, GCommit)
        End If
        LinkClientSaleMoreInfo = Result
    End Function
	
	''' <summary>
	''' No local checks are done. The unlink is always sent to MSaleClient with Me and the more-info
	''' key, and its result is returned unchanged.
	''' </summary>
	Function UnLinkClientSaleMoreInfo(ByRef MoreInfoCompanyCode As GBasic.GBString, ByRef MoreInfoCode As GBasic.GBString, ByRef GCommit As Boolean) As Boolean
        Dim Result As Boolean = True
        If Result = True Then
            Result = GGlobal.MSaleClient.UnLinkClientSaleMoreInfo(Me, MoreInfoCompanyCode, MoreInfoCode, GCommit)
        End If
        UnLinkClientSaleMoreInfo = Result
    End Function
	
	''' <summary>
	''' Passes only Me and GCommit, so MSaleClient receives no more-info key for this call. The
	''' result is returned unchanged.
	''' </summary>
	Function DeleteAllLinkClientSaleMoreInfo(ByRef GCommit As Boolean) As Boolean
        Dim Result As Boolean = True
        If Result = True Then
            Result = GGlobal.MSaleClient.DeleteAllLinkClientSaleMoreInfo(Me, GCommit)
        End If
        DeleteAllLinkClientSaleMoreInfo = Result
    End Function
	
	''' <summary>
	''' Example: with CompanyCode still empty, ValidateAddNew returns False after logging
	''' EMandatoryCompanyCode, AddNewClientSaleOperation is never called, and AddNew returns False.
	''' </summary>
	Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim Result As Boolean = True
        Result = ValidateAddNew()
        If Result = True Then
            Result = GGlobal.MSaleClient.AddNewClientSaleOperation(Me, GCommit)
        End If
        AddNew = Result
    End Function
	
	''' <summary>
	''' ValidateDelete always returns True, so every Delete reaches DeleteClientSaleOperation, even
	''' when the mandatory fields are empty.
	''' </summary>
	Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim Result As Boolean = True
        Result = ValidateDelete()
        If Result = True Then
            Result = GGlobal.MSaleClient.DeleteClientSaleOperation(Me, GCommit)
        End If
        Delete = Result
    End Function
	
	''' <summary>
	''' Runs the same Mandatory check as AddNew before UpdateClientSaleOperation. A failed check
	''' means nothing is sent to MSaleClient.
	''' </summary>
	Function Update(ByRef GCommit As Boolean) As Boolean
        Dim Result As Boolean = True
        Result = ValidateUpdate()
        If Result = True Then
            Result = GGlobal.MSaleClient.UpdateClientSaleOperation(Me, GCommit)
        End If
        Update = Result
    End Function
	
	
	''' <summary>
	''' Reports at most one error, because each later test also needs Result = True. VB's And still
	''' evaluates both operands, but Error.Init runs only for the first missing field. Example: with
	''' CompanyCode empty and OperationDate null, only EMandatoryCompanyCode is raised and the
	''' result is False.
	''' </summary>
	Private Function Mandatory() As Boolean
        Dim Result As Boolean = True
        If mvarCompanyCode.Value = "" Then
            ' The error is logged through GGlobal.GGCI.Error with the EGGCClientSaleOperation
            ' domain and the source names GSaleOperation and Mandatory, and the method returns
            ' False instead of throwing.
            Call GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCClientSaleOperation, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GSaleOperation", "Mandatory")
            Result = False
        End If
        If Result = True And mvarCashState_InternalRef.Value = "" Then
            Call GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCClientSaleOperation, Error_Renamed.EMandatoryCashStateInternalRef, GBasic.GDeclaration.EErrorLevel.ELError, "GSaleOperation", "Mandatory")
            Result = False
        End If
        ' Class_Initialize_Renamed sets OperationDate to null, so a new instance fails here until
        ' a date is assigned.
        If Result = True And mvarOperationDate.DateTimeIsNull Then
            Call GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCClientSaleOperation, Error_Renamed.EMandatoryOperationDate, GBasic.GDeclaration.EErrorLevel.ELError, "GSaleOperation", "Mandatory")
            Result = False
        End If
        Mandatory = Result
    End Function
	
	''' <summary>
	''' Has no conditions, so it always returns True.
	''' </summary>
	Private Function ValidateDelete() As Boolean
        Dim Result As Boolean = True
        ValidateDelete = Result
    End Function
	
	Private Function ValidateUpdate() As Boolean
        Dim Result As Boolean = True
        Result = Mandatory()
        ValidateUpdate = Result
    End Function
	
	Private Function ValidateAddNew() As Boolean
        Dim Result As Boolean = True
        Result = Mandatory()
        ValidateAddNew = Result
    End Function
	
	''' <summary>
	''' Error codes passed to Error.Init. Only the first is set explicitly, so the members count up
	''' as 0, 1, 2 and 3.
	''' </summary>
	Private Enum Error_Renamed
		EMandatoryCompanyCode = 0
		EMandatoryCashStateInternalRef
		EMandatoryOperationDate
		EMandatoryOperationType
	End Enum
	
	
	
	''' <summary>
	''' Sets starting values on the wrappers created in New: empty text for the string fields it
	''' lists, null for the dates and doubles, 0 for the numbers, and False for Deposit. Voucher,
	''' OrderCompanyCode and OrderCode get no explicit value here.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		'***** Init numeric field to 0 and date to null
		mvarCompanyCode.Value = ""
		mvarCashState_InternalRef.Value = ""
		mvarInternalRef = 0
		mvarAccountingDate.SetDateTimeNull()
		mvarOperationDate.SetDateTimeNull()
		' Option Strict Off lets the integer 0 be assigned to the enum field without a cast.
		mvarOperationType = 0
		mvarTransactionCode = 0
		mvarNumFirstTicket = 0
		mvarStartValidityDate.SetDateTimeNull()
		mvarEndValidityDate.SetDateTimeNull()
		mvarAmount.SetNull()
		mvarRateTax.SetNull()
		mvarTicketCompanyCode.Value = ""
		mvarTicketCode.Value = ""
		mvarTicketMinUnit = 0
		mvarTicketUsage = 0
		mvarTicketLabel.Value = ""
		mvarTicketQuantity = 0
		mvarMainCurrencyCode.Value = ""
		mvarTicketPrice.SetNull()
		mvarNumControlTicket = 0
		mvarPriceGroupCompanyCode.Value = ""
		mvarPriceGroupCode.Value = ""
		mvarContractCustomerCompanyCode.Value = ""
		mvarContractCustomerCode.Value = ""
		mvarClientCompanyCode.Value = ""
		mvarClientCode.Value = ""
		mvarMSaleOperation_CompanyCode.Value = ""
		mvarMSaleOperation_CashStateRef.Value = ""
		mvarMSaleOperation_InternalRef = 0
		mvarTaxAmount.SetNull()
		mvarDeposit.Value = False
	End Sub
	
	''' <summary>
	''' Each wrapper object is created before Class_Initialize_Renamed runs, because that routine
	''' sets values on those objects.
	''' </summary>
	Public Sub New()
        mvarCompanyCode = New GBasic.GBString
        mvarCashState_InternalRef = New GBasic.GBString
        mvarAccountingDate = New GBasic.GBDate
        mvarOperationDate = New GBasic.GBDate
        mvarStartValidityDate = New GBasic.GBDate
        mvarEndValidityDate = New GBasic.GBDate
        mvarAmount = New GBasic.GBDouble
        mvarRateTax = New GBasic.GBDouble
        mvarTicketCompanyCode = New GBasic.GBString
        mvarTicketCode = New GBasic.GBString
        mvarTicketLabel = New GBasic.GBString
        mvarMainCurrencyCode = New GBasic.GBString
        mvarTicketPrice = New GBasic.GBDouble
        mvarPriceGroupCompanyCode = New GBasic.GBString
        mvarPriceGroupCode = New GBasic.GBString
        mvarContractCustomerCompanyCode = New GBasic.GBString
        mvarContractCustomerCode = New GBasic.GBString
        mvarVoucher = New GBasic.GBString
        mvarClientCompanyCode = New GBasic.GBString
        mvarClientCode = New GBasic.GBString
        mvarMSaleOperation_CompanyCode = New GBasic.GBString
        mvarMSaleOperation_CashStateRef = New GBasic.GBString
        mvarTaxAmount = New GBasic.GBDouble
        mvarOrderCompanyCode = New GBasic.GBString
        mvarOrderCode = New GBasic.GBString
        mvarDeposit = New GBasic.GBBoolean
        Class_Initialize_Renamed()
    End Sub
End Class

' Holds one payment order as a set of wrapper field objects and hands every lookup and storage
' step to the shared GGlobal.MPaymentOrder module, passing the instance itself so that module can
' read or fill it. The constructor must create the wrapper objects before anything reads a .Value
' through a property, and it finishes by pointing WorkTable at the current table. AddNewPMIOrder
' links a GPMIOrder to this order by copying the order's code and company code into it before it
' is stored through GGlobal.MSMIOrder. Each data method returns the Boolean of the module call
' unchanged.
Option Strict Off
Option Explicit On

Imports GData
Imports GSale
Imports GDeclaration
Imports GBasic

Public Class GPaymentOrder

  '*
  '* Class: DallaBex.GPaymentOrder
  '*
  '* The PaymentOrder class in the GCard library represents a payment order.
  '*
  Private mvarCompanyCode As GBString   '* local copy
  ''' <summary>
  ''' Every GBString, GBDouble and GBDate field is an object reference created in New, so a field
  ''' that is later set to Nothing makes any read of its .Value through the matching property fail.
  ''' </summary>
  Private mvarCode As GBString   '* local copy
  Private mvarClient_Code As GBString   '* local copy
  Private mvarPaymentTypeCode As GBString   '* local copy
  Private mvarPayment_CompanyCode As GBString   '* local copy
  Private mvarMainCurrencyCode As GBString   '* local copy
  Private mvarMainCurrency_CompanyCode As GBString   '* local copy

  Private mvarAmount As GBDouble   '* local copy
  Private mvarDifference As GBDouble   '* local copy
  Private mvarCurrencyCode As GBString   '* local copy
  Private mvarCurrency_CompanyCode As GBString   '* local copy
  Private mvarCurrencyAmount As GBDouble   '* local copy
  Private mvarPaymentDate As GBDate   '* local copy
  Private mvarEndValidityDate As GBDate   '* local copy
  Private mvarEncashDate As GBDate   '* local copy
  Private mvarCancelDate As GBDate   '* local copy
  Private mvarCancelReason_ListCode As GBString   '* local copy
  Private mvarInsertDate As GBDate   '* local copy

  Private mvarExternalRef As GBString   '* local copy
  Private mvarComment As GBString   '* local copy
  ''' <summary>
  ''' InternalStatus is a plain Byte, so it holds 0 to 255, is not created in New and starts at 0.
  ''' </summary>
  Private mvarInternalStatus As Byte   '* local copy
  Private mvarContractCustomer_Code As GBString   '* local copy
  Private mvarContractCustomer_CompanyCode As GBString   '* local copy

  '*
  '* Property: WorkTable
  '*
  '* Property of EPaymentOrderWorkTable type, that contains the class
  '* state machine.
  '*
  Public WorkTable As EPaymentOrderWorkTable

  ''' <summary>
  ''' Each getter returns the stored wrapper object itself rather than a copy of its value, so a
  ''' caller that changes .Value on the result changes this order. The setter swaps in the caller's
  ''' object, and from then on both share it.
  ''' </summary>
  Public Property CompanyCode() As GBString
    Get
      CompanyCode = mvarCompanyCode
    End Get
    Set(ByVal Value As GBString)
      mvarCompanyCode = Value
    End Set
  End Property


  Public Property Code() As GBString
    Get
      Code = mvarCode
    End Get
    Set(ByVal Value As GBString)
      mvarCode = Value
    End Set
  End Property


  Public Property Client_Code() As GBString
    Get
      Client_Code = mvarClient_Code
    End Get
    Set(ByVal Value As GBString)
      mvarClient_Code = Value
    End Set
  End Property

  Public Property EncashDate() As GBDate
    Get
      EncashDate = mvarEncashDate
    End Get
    Set(ByVal Value As GBDate)
      mvarEncashDate = Value
    End Set
  End Property

  Public Property InsertDate() As GBDate
    Get
      InsertDate = mvarInsertDate
    End Get
    Set(ByVal Value As GBDate)
      mvarInsertDate = Value
    End Set
  End Property

  Public Property CancelDate() As GBDate
    Get
      CancelDate = mvarCancelDate
    End Get
    Set(ByVal Value As GBDate)
      mvarCancelDate = Value
    End Set
  End Property

  Public Property EndValidityDate() As GBDate
    Get
      EndValidityDate = mvarEndValidityDate
    End Get
    Set(ByVal Value As GBDate)
      mvarEndValidityDate = Value
    End Set
  End Property

  Public Property PaymentDate() As GBDate
    Get
      PaymentDate = mvarPaymentDate
    End Get
    Set(ByVal Value As GBDate)
      mvarPaymentDate = Value
    End Set
  End Property

  Public Property CancelReason_ListCode() As GBString
    Get
      CancelReason_ListCode = mvarCancelReason_ListCode
    End Get
    Set(ByVal Value As GBString)
      mvarCancelReason_ListCode = Value
    End Set
  End Property


  Public Property Amount() As GBDouble
    Get
      Amount = mvarAmount
    End Get
    Set(ByVal Value As GBDouble)
      mvarAmount = Value
    End Set
  End Property
  Public Property Difference() As GBDouble
    Get
      Difference = mvarDifference
    End Get
    Set(ByVal Value As GBDouble)
      mvarDifference = Value
    End Set
  End Property
  Public Property CurrencyAmount() As GBDouble
    Get
      CurrencyAmount = mvarCurrencyAmount
    End Get
    Set(ByVal Value As GBDouble)
      mvarCurrencyAmount = Value
    End Set
  End Property

  Public Property ExternalRef() As GBString
    Get
      ExternalRef = mvarExternalRef
    End Get
    Set(ByVal Value As GBString)
      mvarExternalRef = Value
    End Set
  End Property

  Public Property Comment() As GBString
    Get
      Comment = mvarComment
    End Get
    Set(ByVal Value As GBString)
      mvarComment = Value
    End Set
  End Property


  Public Property MainCurrencyCode() As GBString
    Get
      MainCurrencyCode = mvarMainCurrencyCode
    End Get
    Set(ByVal Value As GBString)
      mvarMainCurrencyCode = Value
    End Set
  End Property
  Public Property MainCurrency_CompanyCode() As GBString
    Get
      MainCurrency_CompanyCode = mvarMainCurrency_CompanyCode
    End Get
    Set(ByVal Value As GBString)
      mvarMainCurrency_CompanyCode = Value
    End Set
  End Property
  Public Property CurrencyCode() As GBString
    Get
      CurrencyCode = mvarCurrencyCode
    End Get
    Set(ByVal Value As GBString)
      mvarCurrencyCode = Value
    End Set
  End Property
  Public Property Currency_CompanyCode() As GBString
    Get
      Currency_CompanyCode = mvarCurrency_CompanyCode
    End Get
    Set(ByVal Value As GBString)
      mvarCurrency_CompanyCode = Value
    End Set
  End Property
  Public Property PaymentTypeCode() As GBString
    Get
      PaymentTypeCode = mvarPaymentTypeCode
    End Get
    Set(ByVal Value As GBString)
      mvarPaymentTypeCode = Value
    End Set
  End Property

  Public Property Payment_CompanyCode() As GBString
    Get
      Payment_CompanyCode = mvarPayment_CompanyCode
    End Get
    Set(ByVal Value As GBString)
      mvarPayment_CompanyCode = Value
    End Set
  End Property


  Public Property InternalStatus() As Byte
    Get
      InternalStatus = mvarInternalStatus
    End Get
    Set(ByVal Value As Byte)
      mvarInternalStatus = Value
    End Set
  End Property

  Public Property ContractCustomer_Code() As GBString
    Get
      ContractCustomer_Code = mvarContractCustomer_Code
    End Get
    Set(ByVal Value As GBString)
      mvarContractCustomer_Code = Value
    End Set
  End Property


  Public Property ContractCustomer_CompanyCode() As GBString
    Get
      ContractCustomer_CompanyCode = mvarContractCustomer_CompanyCode
    End Get
    Set(ByVal Value As GBString)
      mvarContractCustomer_CompanyCode = Value
    End Set
  End Property

  '*************************************************************************
  '*************************************************************************

  Private Sub Class_Initialize_Renamed()
    '*
    '* The class is initialized to EPOWTCurrent
    '*
    WorkTable = EPaymentOrderWorkTable.EPOWTCurrent

  End Sub
  ''' <summary>
  ''' Creates every wrapper field first and only then calls Class_Initialize_Renamed, so WorkTable
  ''' is set once the object is complete and a new order starts with freshly created wrappers and
  ''' the current work table.
  ''' </summary>
  Public Sub New()
    MyBase.New()
    mvarCompanyCode = New GBString
    mvarCode = New GBString
    mvarClient_Code = New GBString
    mvarPaymentTypeCode = New GBString
    mvarPayment_CompanyCode = New GBString
    mvarMainCurrencyCode = New GBString
    mvarMainCurrency_CompanyCode = New GBString
    mvarAmount = New GBDouble
    mvarDifference = New GBDouble
    mvarCurrencyCode = New GBString
    mvarCurrency_CompanyCode = New GBString
    mvarCurrencyAmount = New GBDouble
    mvarPaymentDate = New GBDate
    mvarEndValidityDate = New GBDate
    mvarEncashDate = New GBDate
    mvarCancelDate = New GBDate
    mvarCancelReason_ListCode = New GBString
    mvarInsertDate = New GBDate
    mvarExternalRef = New GBString
    mvarComment = New GBString
    mvarContractCustomer_Code = New GBString
    mvarContractCustomer_CompanyCode = New GBString
    ' Sets WorkTable to EPOWTCurrent; without this call the field would keep the default value of
    ' its enum type.
    Class_Initialize_Renamed()
  End Sub

  Private Sub Class_Terminate_Renamed()
    '*
    '* This sub is called when the class is unloaded from memory.
    '*
    mvarCompanyCode = Nothing
    mvarCode = Nothing
    mvarClient_Code = Nothing
    mvarPaymentTypeCode = Nothing
    mvarMainCurrencyCode = Nothing
    mvarAmount = Nothing
    mvarDifference = Nothing
    mvarCurrencyCode = Nothing
    mvarCurrencyAmount = Nothing
    mvarPaymentDate = Nothing
    mvarEndValidityDate = Nothing
    mvarEncashDate = Nothing
    mvarCancelDate = Nothing
    mvarCancelReason_ListCode = Nothing
    mvarInsertDate = Nothing
    mvarExternalRef = Nothing
    mvarComment = Nothing
  End Sub
  ''' <summary>
  ''' The WorkTable parameter shadows the public field of the same name, so the table searched is
  ''' the one the caller passes and not the one stored on this object. Me is passed so the module
  ''' works on this instance.
  ''' </summary>
  Public Function Find(ByRef WorkTable As EPaymentOrderWorkTable, ByRef CompanyCode As GBString, ByRef Code As GBString) As Boolean
    Find = GGlobal.MPaymentOrder.FindPayment(WorkTable, CompanyCode, Code, Me)
  End Function
  ''' <summary>
  ''' Same shape as Find, but the record is keyed by a reference value instead of the order code.
  ''' </summary>
  Public Function FindFromRef(ByRef WorkTable As EPaymentOrderWorkTable, ByRef CompanyCode As GBString, ByRef Ref As GBString) As Boolean
    FindFromRef = GGlobal.MPaymentOrder.FindPaymentFromRef(WorkTable, CompanyCode, Ref, Me)
  End Function
  ''' <summary>
  ''' GCommit is passed ByRef, so the module may change the caller's variable. The Boolean returned
  ''' is the module's result unchanged.
  ''' </summary>
  Public Function AddNew(ByRef GCommit As Boolean) As Boolean

    AddNew = GGlobal.MPaymentOrder.AddNew(Me, GCommit)

  End Function
  Public Function Update(ByRef GCommit As Boolean) As Boolean

    Update = GGlobal.MPaymentOrder.Update(Me, GCommit)

  End Function
  ''' <summary>
  ''' Like AddNew and Update, forwards this instance and the caller's GCommit flag to MPaymentOrder.
  ''' </summary>
  Public Function Delete(ByRef GCommit As Boolean) As Boolean

    Delete = GGlobal.MPaymentOrder.Delete(Me, GCommit)

  End Function
  Public Function Transfer(ByRef NewWorkTable As EPaymentOrderWorkTable, ByRef GCommit As Boolean) As Boolean
    '*
    '* The calling parameters are a EWorkTable enumneration type and a
    '* Boolean value. This method make a copy of the current object
    '* in the NewWorkTable table.
    '*
    Transfer = GGlobal.MPaymentOrder.Transfer(Me, NewWorkTable, GCommit)
  End Function
  ''' <summary>
  ''' Returns whatever name the module maps to the given work table; no state of this object is
  ''' used.
  ''' </summary>
  Public Function GetTableName(ByRef WorkTable As EOrderWorkTable) As String

    GetTableName = GGlobal.MPaymentOrder.GetTableName(WorkTable)
  End Function


  ''' <summary>
  ''' This order's Code and CompanyCode must already hold the values to link, because they are
  ''' copied at call time. Only .Value is copied, so PMIOrder keeps its own wrapper objects. For
  ''' example, with Code.Value "A7" and CompanyCode.Value "01", PMIOrder gets Payment_Code.Value
  ''' "A7" and Companycode.Value "01" before AddNewPMI runs.
  ''' </summary>
  Public Function AddNewPMIOrder(ByRef PMIOrder As GPMIOrder, ByRef GCommit As Boolean) As Boolean
    PMIOrder.Payment_Code.Value = Me.Code.Value
    PMIOrder.Companycode.Value = Me.CompanyCode.Value
    ' Storage goes through MSMIOrder.AddNewPMI, the same call GPMIOrder.AddNew makes, so both
    ' paths store the record the same way.
    AddNewPMIOrder = GGlobal.MSMIOrder.AddNewPMI(PMIOrder, GCommit)
  End Function


End Class

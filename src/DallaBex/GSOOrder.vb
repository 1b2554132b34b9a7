Option Strict Off
Option Explicit On

Imports GData
Imports GSale
Imports GDeclaration
Imports GBasic

''' <summary>
''' Holds one sale order line in memory. Lookups and writes go through GGlobal.MSOOrder, and its
''' more-info lines go through GGlobal.MSMIOrder.
''' </summary>
Public Class GSOOrder
  '*
  '* Class: DallaBex.GSOOrder
  '*
  '* The SOOrder class in the GCard library represents a sale order.
  '*
  Private mvarCompanyCode As GBString   '* local copy
  Private mvarOrderCompanyCode As GBString '* local copy
  Private mvar_OrderCode As GBString '* local copy
  Private mvarInternalRef As Double '* local copy
  Private mvarSCashState_InternalRef As GBString '* local copy
  Private mvarCashDeskCode As GBString   '* local copy
  Private mvarCashDeskModelCode As GBString    '* local copy
  Private mvarUserCode As GBString  '* local copy
  Private mvarInsertDate As GBDate    '* local copy
  Private mvarTicketCompanyCode As GBString '* local copy
  Private mvarTicketCode As GBString '* local copy
  Private mvarTicketMinUnit As Short   '* local copy
  Private mvarTicketUsage As Short '* local copy
  Private mvarTicketLabel As GBString '* local copy
  ''' <summary>
  ''' A Short holds -32768 to 32767. Assigning a quantity of 40000 raises an overflow error, and the
  ''' same limit applies to every Short count below.
  ''' </summary>
  Private mvarQuantity As Short   '* local copy
  Private mvarMainCurrencyCode As GBString '* local copy
  Private mvarTicketPrice As GBDouble   '* local copy
  Private mvarAmount As GBDouble  '* local copy
  Private mvarTaxRate As GBDouble   '* local copy
  Private mvarPriceGroupCode As GBString '* local copy
  Private mvarClientCompanyCode As GBString '* local copy
  Private mvar_ClientCode As GBString  '* local copy
  Private mvarStartValidityDate As GBDate '* local copy
  Private mvarEndValidityDate As GBDate '* local copy
  ''' <summary>
  ''' The two ticket numbers are Integer, so they can go beyond the Short limit that the counts
  ''' have.
  ''' </summary>
  Private mvarNumFirstTicket As Integer  '* local copy
  Private mvarNumControlTicket As Integer  '* local copy
  Private mvarLinkQuantity As Short '* local copy
  Private mvarNumberOfUnit As Short '* local copy
  Private mvarRealNumberOfPrinted As Short '* local copy
  Private mvarMainInternalRef As Double ' *local copy
  Private mvarExternalRef As GBString '* local copy
  Private mvarMainExternalRef As GBString '* local copy
  Private mvarInsertNum As Short '* local copy
  Private mvarDeposit As GBBoolean '* local copy

  '*
  '* Property: WorkTable
  '*
  '* Property of EOrderWorkTable type, that contains the class
  '* state machine.
  '*
  Public WorkTable As EOrderWorkTable
  Public Property CompanyCode() As GBString
    Get
      CompanyCode = mvarCompanyCode
    End Get
    Set(ByVal Value As GBString)
      mvarCompanyCode = Value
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
  Public Property TicketCompanyCode() As GBString
    Get
      TicketCompanyCode = mvarTicketCompanyCode
    End Get
    Set(ByVal Value As GBString)
      mvarTicketCompanyCode = Value
    End Set
  End Property
  Public Property TicketCode() As GBString
    Get
      TicketCode = mvarTicketCode
    End Get
    Set(ByVal Value As GBString)
      mvarTicketCode = Value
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
  Public Property CashDeskModelCode() As GBString
    Get
      CashDeskModelCode = mvarCashDeskModelCode
    End Get
    Set(ByVal Value As GBString)
      mvarCashDeskModelCode = Value
    End Set
  End Property
  Public Property CashDeskCode() As GBString
    Get
      CashDeskCode = mvarCashDeskCode
    End Get
    Set(ByVal Value As GBString)
      mvarCashDeskCode = Value
    End Set
  End Property
  Public Property UserCode() As GBString
    Get
      UserCode = mvarUserCode
    End Get
    Set(ByVal Value As GBString)
      mvarUserCode = Value
    End Set
  End Property
  Public Property SCashState_InternalRef() As GBString
    Get
      SCashState_InternalRef = mvarSCashState_InternalRef
    End Get
    Set(ByVal Value As GBString)
      mvarSCashState_InternalRef = Value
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
  Public Property TicketLabel() As GBString
    Get
      TicketLabel = mvarTicketLabel
    End Get
    Set(ByVal Value As GBString)
      mvarTicketLabel = Value
    End Set
  End Property
  Public Property Quantity() As Short
    Get
      Quantity = mvarQuantity
    End Get
    Set(ByVal Value As Short)
      mvarQuantity = Value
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
  Public Property TicketPrice() As GBDouble
    Get
      TicketPrice = mvarTicketPrice
    End Get
    Set(ByVal Value As GBDouble)
      mvarTicketPrice = Value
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
  Public Property TaxRate() As GBDouble
    Get
      TaxRate = mvarTaxRate
    End Get
    Set(ByVal Value As GBDouble)
      mvarTaxRate = Value
    End Set
  End Property
  Public Property PriceGroupCode() As GBString
    Get
      PriceGroupCode = mvarPriceGroupCode
    End Get
    Set(ByVal Value As GBString)
      mvarPriceGroupCode = Value
    End Set
  End Property
  Public Property ClientCompanyCode() As GBString
    Get
      ClientCompanyCode = mvarClientCompanyCode
    End Get
    Set(ByVal Value As GBString)
      mvarClientCompanyCode = Value
    End Set
  End Property
  Public Property Client_Code() As GBString
    Get
      Client_Code = mvar_ClientCode
    End Get
    Set(ByVal Value As GBString)
      mvar_ClientCode = Value
    End Set
  End Property

  Public Property OrderCompanyCode() As GBString
    Get
      OrderCompanyCode = mvarOrderCompanyCode
    End Get
    Set(ByVal Value As GBString)
      mvarOrderCompanyCode = Value
    End Set
  End Property
  Public Property Order_Code() As GBString
    Get
      Order_Code = mvar_OrderCode
    End Get
    Set(ByVal Value As GBString)
      mvar_OrderCode = Value
    End Set
  End Property
  Public Property StartValidityDate() As GBDate
    Get
      StartValidityDate = mvarStartValidityDate
    End Get
    Set(ByVal Value As GBDate)
      mvarStartValidityDate = Value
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
  Public Property NumFirstTicket() As Integer
    Get
      NumFirstTicket = mvarNumFirstTicket
    End Get
    Set(ByVal Value As Integer)
      mvarNumFirstTicket = Value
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
  Public Property LinkQuantity() As Short
    Get
      LinkQuantity = mvarLinkQuantity
    End Get
    Set(ByVal Value As Short)
      mvarLinkQuantity = Value
    End Set
  End Property
  Public Property NumberOfUnit() As Short
    Get
      NumberOfUnit = mvarNumberOfUnit
    End Get
    Set(ByVal Value As Short)
      mvarNumberOfUnit = Value
    End Set
  End Property
  Public Property RealNumberOfPrinted() As Short
    Get
      RealNumberOfPrinted = mvarRealNumberOfPrinted
    End Get
    Set(ByVal Value As Short)
      mvarRealNumberOfPrinted = Value
    End Set
  End Property
  Public Property MainInternalRef() As Double
    Get
      MainInternalRef = mvarMainInternalRef
    End Get
    Set(ByVal Value As Double)
      mvarMainInternalRef = Value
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
  Public Property MainExternalRef() As GBString
    Get
      MainExternalRef = mvarMainExternalRef
    End Get
    Set(ByVal Value As GBString)
      mvarMainExternalRef = Value
    End Set
  End Property
  Public Property InsertNum() As Short
    Get
      InsertNum = mvarInsertNum
    End Get
    Set(ByVal Value As Short)
      mvarInsertNum = Value
    End Set
  End Property
  Public Property Deposit() As GBBoolean
    Get
      Deposit = mvarDeposit
    End Get
    Set(ByVal Value As GBBoolean)
      mvarDeposit = Value
    End Set
  End Property

  '*
  '* Method: Initialize_Renamed
  '*
  '* This method initializes the member of the class.
  '*
  Private Sub Class_Initialize_Renamed()

    WorkTable = EOrderWorkTable.EOWTCurrent

    ' New already leaves this at 0. Setting it here keeps a fresh order at no printed tickets even
    ' if the field declaration changes.
    mvarRealNumberOfPrinted = 0

  End Sub

  ''' <summary>
  ''' Every wrapper field is created here, so a property never returns Nothing on a new object. The
  ''' Short, Integer and Double fields start at 0, including InternalRef and MainInternalRef.
  ''' </summary>
  Public Sub New()
    MyBase.New()
    mvarCompanyCode = New GBString
    mvarOrderCompanyCode = New GBString
    mvar_OrderCode = New GBString
    mvarSCashState_InternalRef = New GBString
    mvarCashDeskCode = New GBString
    mvarCashDeskModelCode = New GBString
    mvarUserCode = New GBString
    mvarInsertDate = New GBDate
    mvarTicketCompanyCode = New GBString
    mvarTicketCode = New GBString
    mvarTicketLabel = New GBString
    mvarMainCurrencyCode = New GBString
    mvarTicketPrice = New GBDouble
    mvarAmount = New GBDouble
    mvarTaxRate = New GBDouble
    mvarPriceGroupCode = New GBString
    mvarClientCompanyCode = New GBString
    mvar_ClientCode = New GBString
    mvarStartValidityDate = New GBDate
    mvarEndValidityDate = New GBDate
    mvarExternalRef = New GBString
    mvarMainExternalRef = New GBString
    mvarDeposit = New GBBoolean
    ' This runs last, after every field exists.
    Class_Initialize_Renamed()
  End Sub
  ''' <summary>
  ''' The argument order differs from GPaymentOrder.Find. Here the work table comes last, after the
  ''' company code and the external reference.
  ''' </summary>
  Public Function FindFromExternalRef(ByRef CompanyCode As GBString, ByRef ExternalRef As GBString, ByRef WorkTable As EOrderWorkTable) As Boolean
    FindFromExternalRef = GGlobal.MSOOrder.FindFromExternalRef(CompanyCode, ExternalRef, WorkTable, Me)
  End Function
  Public Function FindFirstFromOrder(ByRef Order As GOrder) As Boolean
    '*
    '* The calling parameters is a GOrder object. This method
    '* get the first record of SOOrder whith same Orderidentifier of
    '* the GOrder.
    '*
    FindFirstFromOrder = GGlobal.MSOOrder.FindFirstSOOrderFromOrder(Order, Me)
  End Function
  Public Function FindNextFromOrder() As Boolean
    '*
    '* The calling parameters is nothing. This method gets the
    '* next record of a set of SOOrder made in a GFindFirstFromOrder.
    '*
    FindNextFromOrder = GGlobal.MSOOrder.FindNextSOOrderFromOrder(Me)
  End Function

  Public Function AddNew(ByRef GCommit As Boolean) As Boolean
    '*
    '* The calling parameteris a boolean value, that indicates if a
    '* transaction has to be executed inside the function.
    '*
    AddNew = GGlobal.MSOOrder.AddNew(Me, GCommit)
  End Function
  Public Function Update(ByRef GCommit As Boolean) As Boolean
    '*
    '* The calling parameter is a Boolean value, that indicates if a
    '* transaction has to be executed inside the function.
    '*
    Update = GGlobal.MSOOrder.Update(Me, GCommit)
  End Function
  ''' <summary>
  ''' The object's own WorkTable field is left as it was. Set it yourself if later calls should use
  ''' NewWorkTable.
  ''' </summary>
  Public Function Transfer(ByRef NewWorkTable As EOrderWorkTable, ByRef GCommit As Boolean) As Boolean
    '*
    '* The calling parameters are a EWorkTable enumneration type and a
    '* Boolean value. This method make a copy of the current object
    '* in the NewWorkTable table.
    '*
    Transfer = GGlobal.MSOOrder.Transfer(Me, NewWorkTable, GCommit)
  End Function
  Public Function GetTableName(ByRef WorkTable As EOrderWorkTable) As String
    '*
    '* The calling parameter is an EWorkTable enumeration type.
    '* This method returns the current or old table of SOOrder
    '*
    GetTableName = GGlobal.MSOOrder.GetTableName(WorkTable)
  End Function

  ''' <summary>
  ''' Me is passed as the parent and the first linked line is loaded into SMIOrder. This is the same
  ''' call as SMIOrder.FindFirstFromSOOrder(Me).
  ''' </summary>
  Public Function FindFirstSMIOrder(ByRef SMIOrder As GSMIOrder) As Boolean
    '*
    '* This method returns the first SMORder object connected to the
    '* current object.
    '*
    FindFirstSMIOrder = GGlobal.MSMIOrder.FindFirstSMIOrderFromSOOrder(Me, SMIOrder)
  End Function
  ''' <summary>
  ''' This object is not passed on, only SMIOrder. The search continues from the state the manager
  ''' kept in FindFirstSMIOrder, so SMIOrder should be the same object used there.
  ''' </summary>
  Public Function FindNextSMIOrder(ByRef SMIOrder As GSMIOrder) As Boolean
    '*
    '* This method returns the next SMORder object connected to the
    '* current object. This method has to be called after a
    '* FindFirstSMIOrder.
    '*
    FindNextSMIOrder = GGlobal.MSMIOrder.FindNextSMIOrderFromSOOrder(SMIOrder)
  End Function
  ''' <summary>
  ''' Unlike GSMIOrder.Clone, this writes into an object the caller supplies, and the manager does
  ''' the copying. NewObject is ByRef, so the manager may also replace the caller's reference.
  ''' </summary>
  Public Sub Clone(ByRef NewObject As GSOOrder)
    '*
    '* This method clone the current object into a new object.
    '*
    GGlobal.MSOOrder.Clone(Me, NewObject)
  End Sub
  Public Function Delete(ByRef GCommit As Boolean) As Boolean
    '*
    '* The calling parameter is a boolean value, that indicates if a
    '* transection has to be executed inside the DeleteSOOrder function.
    '*
    Delete = GGlobal.MSOOrder.DeleteSOOrder(Me, GCommit)
  End Function
  ''' <summary>
  ''' Order_Code, InternalRef and CompanyCode are copied into SMIOrder before the insert,
  ''' overwriting anything set there. Call this only after this order has its InternalRef. On a new
  ''' order that is still 0, the line would be linked to InternalRef 0.
  ''' </summary>
  Public Function AddNewSMIOrder(ByRef SMIOrder As GSMIOrder, ByRef GCommit As Boolean) As Boolean
    SMIOrder.Order_Code.Value = Me.Order_Code.Value
    ' InternalRef is a Double, so it is copied directly. The code fields are copied through .Value
    ' into the line's own wrappers.
    SMIOrder.SOOrder_InternalRef = Me.InternalRef
    SMIOrder.Companycode.Value = Me.CompanyCode.Value
    AddNewSMIOrder = GGlobal.MSMIOrder.AddNew(SMIOrder, GCommit)
  End Function

End Class

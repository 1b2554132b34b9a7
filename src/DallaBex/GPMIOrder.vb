Option Strict Off
Option Explicit On

Imports GData
Imports GSale
Imports GDeclaration
Imports GBasic

''' <summary>
''' This is one more-info line of a payment order. It is tied to its payment through Companycode and
''' Payment_Code.
''' </summary>
Public Class GPMIOrder
  '*
  '* Class: DallaBex.GPMIOrder
  '*
  '* The PMIOrder class in the GCard library represents a payment more
  '* info parameter.
  '*
  Private mvarCompanyCode As GBString  '* local copy
  Private mvarPayment_Code As GBString  '* local copy
  Private mvarInternalRef As Double  '* local copy
  Private mvarMoreInfoCompanyCode As GBString  '* local copy
  Private mvarMoreInfoCode As GBString  '* local copy
  Private mvarInfo As GBString   '* local copy
  Private mvarNumOrder As Short  '* local copy

  '*
  '* Property: WorkTable
  '*
  '* Property of EPaymentOrderWorkTable type, that contains the class
  '* state machine.
  '*
  Public WorkTable As EPaymentOrderWorkTable

  Public Property Companycode() As GBString
    Get
      Companycode = mvarCompanyCode
    End Get
    Set(ByVal Value As GBString)
      mvarCompanyCode = Value
    End Set
  End Property
  Public Property Payment_Code() As GBString
    Get
      Payment_Code = mvarPayment_Code
    End Get
    Set(ByVal Value As GBString)
      mvarPayment_Code = Value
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
  Public Property MoreInfoCompanyCode() As GBString
    Get
      MoreInfoCompanyCode = mvarMoreInfoCompanyCode
    End Get
    Set(ByVal Value As GBString)
      mvarMoreInfoCompanyCode = Value
    End Set
  End Property
  Public Property MoreInfoCode() As GBString
    Get
      MoreInfoCode = mvarMoreInfoCode
    End Get
    Set(ByVal Value As GBString)
      mvarMoreInfoCode = Value
    End Set
  End Property
  Public Property Info() As GBString
    Get
      Info = mvarInfo
    End Get
    Set(ByVal Value As GBString)
      mvarInfo = Value
    End Set
  End Property
  Public Property NumOrder() As Short
    Get
      NumOrder = mvarNumOrder
    End Get
    Set(ByVal Value As Short)
      mvarNumOrder = Value
    End Set
  End Property

  '*
  '* Method: New
  '*
  '* This method initializes the member of the class.
  '*
  Public Sub New()
    ' Only the wrapper fields are created here. InternalRef and NumOrder are plain numbers and
    ' start at 0.
    MyBase.New()
    mvarCompanyCode = New GBString
    mvarPayment_Code = New GBString
    mvarMoreInfoCompanyCode = New GBString
    mvarMoreInfoCode = New GBString
    mvarInfo = New GBString


    '*
    '* The class is initialized to EPOWTCurrent
    '*
    WorkTable = EPaymentOrderWorkTable.EPOWTCurrent

  End Sub

  ''' <summary>
  ''' GPaymentOrder.AddNewPMIOrder fills Companycode and Payment_Code before making this same
  ''' manager call. When AddNew is called directly, the caller has to set those fields.
  ''' </summary>
  Public Function AddNew(ByRef GCommit As Boolean) As Boolean

    AddNew = GGlobal.MSMIOrder.AddNewPMI(Me, GCommit)

  End Function
  ''' <summary>
  ''' The table name depends only on the WorkTable argument, not on this object's state.
  ''' </summary>
  Public Function GetTableName(ByRef WorkTable As EPaymentOrderWorkTable) As String

    GetTableName = GGlobal.MSMIOrder.GetPMITableName(WorkTable)
  End Function
End Class

' Holds one more-info record tied to a sale order, keyed by its own internal reference and by the
' sale order's internal reference and code. Storage and lookup are forwarded to GGlobal.MSMIOrder.
' Lookups run as a first/next pair: FindFirstFromSOOrder starts from a GSOOrder, and
' FindNextFromSOOrder continues with no arguments. Clone builds a copy that shares no wrapper
' object with the source.
Option Strict Off
Option Explicit On

Imports GDeclaration
Imports GBasic
Imports GSale
Imports GData

Public Class GSMIOrder
    '*
    '* Class: DallaBex.GSMIOrder
    '*
    '* The SOMIOrder class in the GCard library represents
    '* more info parameters set on sale cash register.
    '*
    Private mvarCompanyCode As GBString  '* local copy
    ''' <summary>
    ''' These are plain Doubles, not wrappers, so they are not created in New and start at 0; the
    ''' same holds for NumOrder.
    ''' </summary>
    Private mvarSOOrder_InternalRef As Double  '* local copy
    Private mvarInternalRef As Double  '* local copy
    Private mvarOrder_Code As GBString  '* local copy
    Private mvarMoreInfoCompanyCode As GBString  '* local copy
    Private mvarMoreInfoCode As GBString  '* local copy
    Private mvarInfo As GBString  '* local copy
    Private mvarNumOrder As Short  '* local copy

    '*
    '* Property: WorkTable
    '*
    '* Property of EOrderWorkTable type, that contains the class
    '* state machine.
    '*
    Public WorkTable As EOrderWorkTable

    Public Sub New()
        MyBase.New()
        mvarCompanyCode = New GBString
        mvarOrder_Code = New GBString
        mvarMoreInfoCompanyCode = New GBString
        mvarMoreInfoCode = New GBString
        mvarInfo = New GBString


        '*
        '* The class is initialized to EOWTCurrent
        '*
        WorkTable = EOrderWorkTable.EOWTCurrent
    End Sub

    ''' <summary>
    ''' Builds the copy through New so it gets its own wrapper objects, then copies only each .Value
    ''' across. Changing Info.Value on the clone therefore leaves the source unchanged. Numbers and
    ''' WorkTable copy by value. Private fields of the new instance are reachable here because
    ''' Private access in VB applies per class. Every wrapper field of the source must be
    ''' non-Nothing.
    ''' </summary>
    Public Function Clone() As GSMIOrder
        Dim NewObject As New GSMIOrder

        With NewObject
            .mvarCompanyCode.Value = mvarCompanyCode.Value
            .mvarSOOrder_InternalRef = mvarSOOrder_InternalRef
            .mvarInternalRef = mvarInternalRef
            .mvarOrder_Code.Value = mvarOrder_Code.Value
            .mvarMoreInfoCompanyCode.Value = mvarMoreInfoCompanyCode.Value
            .mvarMoreInfoCode.Value = mvarMoreInfoCode.Value
            .mvarInfo.Value = mvarInfo.Value
            .mvarNumOrder = mvarNumOrder
            ' WorkTable is copied too, so the clone refers to the same table as the source rather
            ' than to the EOWTCurrent its constructor set.
            .WorkTable = WorkTable
        End With

        Clone = NewObject
    End Function
    Public Property Companycode() As GBString
        Get
            Companycode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarCompanyCode = Value
        End Set
    End Property
    Public Property SOOrder_InternalRef() As Double
        Get
            SOOrder_InternalRef = mvarSOOrder_InternalRef
        End Get
        Set(ByVal Value As Double)
            mvarSOOrder_InternalRef = Value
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
    Public Property Order_Code() As GBString
        Get
            Order_Code = mvarOrder_Code
        End Get
        Set(ByVal Value As GBString)
            mvarOrder_Code = Value
        End Set
    End Property

    Public Function AddNew(ByRef GCommit As Boolean) As Boolean

        AddNew = GGlobal.MSMIOrder.AddNew(Me, GCommit)

    End Function
    Public Function FindFirstFromSOOrder(ByRef SOrder As GSOOrder) As Boolean

        FindFirstFromSOOrder = GGlobal.MSMIOrder.FindFirstSMIOrderFromSOOrder(SOrder, Me)

    End Function
    ''' <summary>
    ''' No key is passed, so the position this call continues from must be kept by MSMIOrder or by
    ''' this object from the earlier FindFirstFromSOOrder call.
    ''' </summary>
    Public Function FindNextFromSOOrder() As Boolean

        FindNextFromSOOrder = GGlobal.MSMIOrder.FindNextSMIOrderFromSOOrder(Me)

    End Function
    Public Function GetTableName(ByRef WorkTable As EOrderWorkTable) As String

        GetTableName = GGlobal.MSMIOrder.GetTableName(WorkTable)
    End Function
End Class

' Represents a cash desk type with a code, a label, a system flag and a model code, and guards its
' writes. AddNew and Update require a code and a label, and Delete refuses system types. Each
' failure is recorded through GGlobal.GDI.Error.Init under MyDomain. Only after its check passes
' is the object passed to GGlobal.MCashDesk, with the caller's commit flag passed through.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GSafe
Imports SelraLia

<System.Runtime.InteropServices.ProgId("GCashDeskType_NET.GCashDeskType")> Public Class GCashDeskType
    Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGCashDeskType

    ''' <summary>
    ''' Numbering starts at 1, and each failing check records exactly one of these values.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCode = 1
        EMandatoryLabel = 2
        ESystemType = 3
    End Enum
    '===========================================================================
    ' ATTRIBUTS
    '===========================================================================
    Private mvarCode As GBString
    Private mvarLabel As GBString
    Private mvarIsSystem As GBBoolean
    ''' <summary>
    ''' CDTCodeModel is stored and exposed, and starts empty; no check here reads it.
    ''' </summary>
    Private mvarCDTCodeModel As GBasic.GBString

    '=========================================
    '== Les methodes publiques de la classe ==
    '=========================================
    Public Function AddNew(ByRef pb_commit As Boolean) As Boolean
        AddNew = (ValidateAddNew())
        If AddNew Then
            AddNew = GGlobal.MCashDesk.AddNewCashDeskType(Me, pb_commit)
        End If
    End Function

    ''' <summary>
    ''' Delete is blocked for system types before any persistence call is made.
    ''' </summary>
    Public Function Delete(ByRef pb_commit As Boolean) As Boolean
        Delete = (ValidateDelete())
        If Delete Then
            Delete = GGlobal.MCashDesk.DeleteCashDeskType(Me, pb_commit)
        End If
    End Function

    Public Function Update(ByRef pb_commit As Boolean) As Boolean
        Update = (ValidateUpdate())
        If Update Then
            Update = GGlobal.MCashDesk.UpdateCashDeskType(Me, pb_commit)
        End If
    End Function

    Public Property Code() As GBString
        Get
            Code = (mvarCode)
        End Get

        Set(ByVal value As GBString)
            mvarCode = value
        End Set
    End Property

    Public Property Label() As GBString
        Get
            Label = (mvarLabel)
        End Get

        Set(ByVal value As GBString)
            mvarLabel = value
        End Set
    End Property

    ''' <summary>
    ''' When True, the type cannot be removed through Delete.
    ''' </summary>
    Public Property IsSystem() As GBBoolean
        Get
            IsSystem = (mvarIsSystem)
        End Get

        Set(ByVal value As GBBoolean)
            mvarIsSystem = value
        End Set
    End Property

    Public Property CDTCodeModel() As GBasic.GBString
        Get
            CDTCodeModel = (mvarCDTCodeModel)
        End Get

        Set(ByVal value As GBasic.GBString)
            mvarCDTCodeModel = value
        End Set
    End Property

    '=========================================
    '== Les methodes privees de la classe ==
    '=========================================
    Private Function Mandatory() As Boolean
        ' Code is checked before Label, and the second check runs only if the first passed, so a
        ' record missing both reports only EMandatoryCode.
        Const MyMethod As String = "Mandatory"
        Dim res As Boolean
        res = True

        If mvarCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCashDeskType", MyMethod, , , , "")
            res = False
        End If

        If (res = True) And (mvarLabel.Value = "") Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GCashDeskType", MyMethod, , , , "")
            res = False
        End If
        Mandatory = res
    End Function

    ''' <summary>
    ''' Only the system flag matters for deletion, so a type with an empty code or label can still
    ''' be deleted.
    ''' </summary>
    Private Function ValidateDelete() As Boolean
        Const MyMethod As String = "Mandatory"
        Dim res As Boolean
        res = True

        If IsSystem.Value Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.ESystemType, GBasic.GDeclaration.EErrorLevel.ELError, "GCashDeskType", MyMethod, , , , "")
            res = False
        End If

        ValidateDelete = res
    End Function

    '======
    ' UPDATE
    '======
    Private Function ValidateUpdate() As Boolean
        ' Update and AddNew share this single rule, so a change to Mandatory affects both.
        ValidateUpdate = Mandatory()
    End Function

    '======
    ' ADDNEW
    '======
    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()
    End Function

    Private Sub Class_Initialize_Renamed()
        mvarCode.Value = ""
        mvarLabel.Value = ""
        mvarIsSystem.Value = False
        mvarCDTCodeModel.Value = ""
    End Sub
    ''' <summary>
    ''' Every wrapper must exist before Class_Initialize_Renamed writes its Value, hence this order.
    ''' </summary>
    Public Sub New()
        mvarCode = New GBString
        mvarLabel = New GBString
        mvarIsSystem = New GBBoolean
        mvarCDTCodeModel = New GBasic.GBString
        Class_Initialize_Renamed()
    End Sub
End Class

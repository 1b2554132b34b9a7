' Holds one authorised extra-info definition (company code, code, label and client-info kind) and
' persists it through GGlobal.MSaleClient. AddNew and Update first run Mandatory, which rejects
' the first empty field and records a GGCI error, and only then delegate; Delete delegates without
' checks. The constructor creates the three string holders and sets every field to its empty
' default, so a new instance fails validation until all four fields are filled.
Imports GBasic
Imports System.Runtime.InteropServices

<ProgId("GMoreInfoAutorised_NET.GMoreInfoAutorised")> Public Class GMoreInfoAutorised
    ''' <summary>
    ''' Message identifiers passed to Error.Init by Mandatory, one per required field; the values
    ''' are positional, so reordering the members changes which message each check reports.
    ''' </summary>
    Private Enum ELabel
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
        EMandatoryInfoClient
    End Enum
    Private mvarCompanyCode As GBString
    Public Property CompanyCode() As GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property
    Private mvarCode As GBString
    Public Property Code() As GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
        End Set
    End Property
    Private mvarLabel As GBString
    Public Property Label() As GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarLabel = Value
        End Set
    End Property
    Private mvarInfoClient As GDeclaration.EInfoClient
    Public Property InfoClient() As GDeclaration.EInfoClient
        Get
            InfoClient = mvarInfoClient
        End Get
        Set(ByVal Value As GDeclaration.EInfoClient)
            mvarInfoClient = Value
        End Set
    End Property
    ''' <summary>
    ''' Checks the fields in order and stops at the first one missing. With CompanyCode empty only
    ''' EMandatoryCompanyCode is recorded, because GResult is already False for the later tests. An
    ''' InfoClient of EICNone counts as missing.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim GResult As Boolean

        GResult = True
        'Champs obligatoires
        If GResult And Me.mvarCompanyCode.Value = "" Then
            Call GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCGMoreInfoAutorised, ELabel.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GMoreInfoAutorised", "Mandatory", "", "", 0, "")
            GResult = False
        End If
        If GResult And Me.mvarCode.Value = "" Then
            Call GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCGMoreInfoAutorised, ELabel.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GMoreInfoAutorised", "Mandatory", "", "", 0, "")
            GResult = False
        End If
        If GResult And Me.mvarLabel.Value = "" Then
            Call GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCGMoreInfoAutorised, ELabel.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GMoreInfoAutorised", "Mandatory", "", "", 0, "")
            GResult = False
        End If
        If GResult And Me.mvarInfoClient = GDeclaration.EInfoClient.EICNone Then
            Call GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCGMoreInfoAutorised, ELabel.EMandatoryInfoClient, GBasic.GDeclaration.EErrorLevel.ELError, "GMoreInfoAutorised", "Mandatory", "", "", 0, "")
            GResult = False
        End If
        Mandatory = GResult
    End Function
    ''' <summary>
    ''' No precondition is checked, so Delete always reaches MSaleClient.
    ''' </summary>
    Private Function ValidateDelete() As Boolean
        Dim GResult As Boolean

        GResult = True

        ValidateDelete = GResult
    End Function
    Private Function ValidateUpdate() As Boolean
        Dim GResult As Boolean

        GResult = True
        'Champs obligatoires
        GResult = Me.Mandatory
        ValidateUpdate = GResult
    End Function
    Private Function ValidateAddNew() As Boolean
        Dim GResult As Boolean

        GResult = True
        'Champs obligatoires
        GResult = Me.Mandatory
        ValidateAddNew = GResult
    End Function
    ''' <summary>
    ''' Returns False without touching the database when validation fails; otherwise returns
    ''' MSaleClient's result, with GCommit passed through unchanged.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim GResult As Boolean

        GResult = True
        GResult = Me.ValidateAddNew
        If GResult = True Then
            GResult = GGlobal.MSaleClient.AddNewMoreInfoAutorised(Me, GCommit)
        End If
        AddNew = GResult
    End Function
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim GResult As Boolean

        GResult = True
        GResult = Me.ValidateDelete
        If GResult = True Then
            GResult = GGlobal.MSaleClient.DeleteMoreInfoAutorised(Me, GCommit)
        End If
        Delete = GResult
    End Function
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim GResult As Boolean

        GResult = True
        GResult = Me.ValidateUpdate
        If GResult = True Then
            GResult = GGlobal.MSaleClient.UpdateMoreInfoAutorised(Me, GCommit)
        End If
        Update = GResult
    End Function
    ''' <summary>
    ''' Empty strings and EICNone are exactly the defaults Mandatory treats as missing.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarLabel.Value = ""
        mvarInfoClient = GDeclaration.EInfoClient.EICNone
    End Sub
    Public Sub New()
        MyBase.New()
        'CLASS INITIALISATION
        mvarCompanyCode = New GBasic.GBString
        mvarCode = New GBasic.GBString
        mvarLabel = New GBasic.GBString
        'END CLASS INITIALISATION
        Call Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()
        'CLASS TERMINATION
        mvarCompanyCode = Nothing
        mvarCode = Nothing
        mvarLabel = Nothing
        'END CLASS TERMINATION
    End Sub
    ''' <summary>
    ''' Runs at garbage collection, releasing the string holders before the base finalizer.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Call Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
End Class

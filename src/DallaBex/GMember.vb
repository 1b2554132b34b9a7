' Holds the keys and attributes of one family membership: company, family and client codes, a
' FamilyChef flag and a FamilyLink_ListCode. It forwards add, update and delete to
' GGlobal.MFamily. AddNew and Update first run Mandatory, which requires the three codes, while
' Delete forwards without checks. Each property exposes its backing field directly, and the
' constructor sets every field to an empty string or False.
Option Strict Off
Option Explicit On

Imports GBasic.GTools
Imports GBasic.GDeclaration

<System.Runtime.InteropServices.ProgId("GMember_NET.GMember")> Public Class GMember

#Region "Constants errors code"

    ''' <summary>
    ''' No explicit values are given, so members are numbered 0, 1 and 2 in order. These are the
    ''' codes Mandatory passes to GGCI.Error.Init.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryFamily_Code
        EMandatoryClient_Code
    End Enum

#End Region

#Region "Attributes"

    Private mvarCompanyCode As GBasic.GBString = New GBasic.GBString
    Private mvarFamily_Code As GBasic.GBString = New GBasic.GBString
    Private mvarClient_Code As GBasic.GBString = New GBasic.GBString
    Private mvarFamilyChef As GBasic.GBBoolean = New GBasic.GBBoolean
    Private mvarFamilyLink_ListCode As GBasic.GBString = New GBasic.GBString

#End Region

#Region "Methods"

    ''' <summary>
    ''' Returns False without calling MFamily when a mandatory code is empty, leaving the error
    ''' recorded by Mandatory. GCommit is passed on unchanged.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean

        Dim ret As Boolean

        ret = True
        ret = ValidateAddNew()
        If ret Then
            ret = GGlobal.MFamily.AddNewMember(Me, GCommit)
        End If

        AddNew = ret

    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean

        Dim ret As Boolean

        ret = True
        ret = ValidateDelete()
        If ret Then
            ret = GGlobal.MFamily.DeleteMember(Me, GCommit)
        End If

        Delete = ret

    End Function

    ''' <summary>
    ''' oldMember is forwarded as given and may be Nothing; MFamily.UpdateMember decides how it is
    ''' used.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean, Optional ByRef oldMember As GMember = Nothing) As Boolean

        Dim ret As Boolean

        ret = True
        ret = ValidateUpdate()
        If ret Then
            ret = GGlobal.MFamily.UpdateMember(Me, GCommit, oldMember)
        End If

        Update = ret

    End Function

#End Region

#Region "Private Methods: Invariant"

    Private Function ValidateAddNew() As Boolean

        Dim ret As Boolean

        ret = True
        ret = Mandatory
        ValidateAddNew = ret

    End Function

    ''' <summary>
    ''' Always succeeds, so the outcome of Delete depends only on MFamily.DeleteMember.
    ''' </summary>
    Private Function ValidateDelete() As Boolean

        Dim ret As Boolean

        ret = True
        ValidateDelete = ret

    End Function

    Private Function ValidateUpdate() As Boolean

        Dim ret As Boolean

        ret = True
        ret = Mandatory
        ValidateUpdate = ret

    End Function

    ''' <summary>
    ''' Checks CompanyCode, Family_Code and Client_Code in that order. Each test includes ret, so
    ''' only the first empty code is recorded in GGCI.Error; for example, with company and client
    ''' both empty, only EMandatoryCompanyCode is reported. A Value of "" or Nothing, which VB
    ''' compares equal to "", counts as missing, but blanks do not.
    ''' </summary>
    Private Function Mandatory() As Boolean

        Dim ret As Boolean

        ret = True

        If ret And mvarCompanyCode.Value = "" Then
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMember, Error_Renamed.EMandatoryCompanyCode, EErrorLevel.ELError, "GMember", "Mandatory", "")
            ret = False
        End If
        If ret And mvarFamily_Code.Value = "" Then
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMember, Error_Renamed.EMandatoryFamily_Code, EErrorLevel.ELError, "GMember", "Mandatory", "")
            ret = False
        End If
        If ret And mvarClient_Code.Value = "" Then
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMember, Error_Renamed.EMandatoryClient_Code, EErrorLevel.ELError, "GMember", "Mandatory", "")
            ret = False
        End If

        Mandatory = ret

    End Function

#End Region

#Region "Constructor and Destructor"

    ''' <summary>
    ''' These defaults let Mandatory spot unset codes by comparing with "".
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarFamily_Code.Value = ""
        mvarClient_Code.Value = ""
        mvarFamilyChef.Value = False
        mvarFamilyLink_ListCode.Value = ""
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Runs from Finalize during garbage collection and only drops the field references.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        mvarCompanyCode = Nothing
        mvarFamily_Code = Nothing
        mvarClient_Code = Nothing
        mvarFamilyChef = Nothing
        mvarFamilyLink_ListCode = Nothing
    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub


#End Region

#Region "Properties"

    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    Public Property Family_Code() As GBasic.GBString
        Get
            Family_Code = mvarFamily_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarFamily_Code = Value
        End Set
    End Property

    Public Property Client_Code() As GBasic.GBString
        Get
            Client_Code = mvarClient_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarClient_Code = Value
        End Set
    End Property

    Public Property FamilyChef() As GBasic.GBBoolean
        Get
            FamilyChef = mvarFamilyChef
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarFamilyChef = Value
        End Set
    End Property

    Public Property FamilyLink_ListCode() As GBasic.GBString
        Get
            FamilyLink_ListCode = mvarFamilyLink_ListCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarFamilyLink_ListCode = Value
        End Set
    End Property

#End Region

End Class

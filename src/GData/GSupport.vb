' Represents one support record as a set of wrapper-typed public fields and saves it through
' GGlobal.MPrinting. AddNew, Update and Delete each run a private validation step first, and they
' call the data layer only when that step passes. Validation stops at the first empty mandatory
' field and reports a single error through GGlobal.GDI.Error.Init. MediaKind looks up the linked
' support type on first read and caches the result for the object's lifetime.
Option Strict Off
Option Explicit On

Imports GBasic

Imports GDevice

Public Class GSupport
    ''' <summary>
    ''' Passed to every Error.Init call below so that reported errors are tagged with this class's
    ''' domain.
    ''' </summary>
    Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGSupport
	
	Public CompanyCode As New GBString
    Public Code As New GBString
    Public Label As New GBString
    Public Duplicate As New GBBoolean
    Public Ticket_CompanyCode As New GBString
    Public Ticket_Code As New GBString
    Public Ticket_MinUnit As New GBInteger
    Public InsertDate As New GBDate
    Public UpdateDate As New GBDate
    Public Logo As New GBString

    Public ExternalRef As New GBString
    Public SupportType_Code As New GBString
    Public SupportType_CompanyCode As New GBString

    ''' <summary>
    ''' Returns False without calling MPrinting when a mandatory field is empty; otherwise returns
    ''' whatever AddNewSupport returns. GCommit is passed ByRef straight through to the data layer.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim MyAddNew As Boolean

        MyAddNew = ValidateAddNew()

        If MyAddNew Then
            MyAddNew = GGlobal.MPrinting.AddNewSupport(Me, GCommit)
        End If

        AddNew = MyAddNew
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean

        ' ValidateUpdate also stamps UpdateDate with Now, so the saved timestamp changes only when
        ' the mandatory check passes.
        Dim MyUpdate = ValidateUpdate()

        If MyUpdate Then
            MyUpdate = GGlobal.MPrinting.UpdateSupport(Me, GCommit)
        End If

        Update = MyUpdate
    End Function

    ''' <summary>
    ''' ValidateDelete always returns True, so every call reaches DeleteSupport.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim MyDelete = ValidateDelete()

        If MyDelete Then
            MyDelete = GGlobal.MPrinting.DeleteSupport(Me, GCommit)
        End If

        Delete = MyDelete
    End Function

    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBString) As GGenericCollection(Of GSupport)
        FindByExternalRef = GGlobal.MPrinting.FindSupportByExternalRef(ExternalRef)
    End Function
    ''' <summary>
    ''' Uses the fixed key "Support" to build the default item list for the company.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GItemList
        MakeItemList = GGData.MakeDefaultItemList("Support", Company, WithSuppliers)
    End Function
    ''' <summary>
    ''' Members take the implicit values 0, 1 and 2 and are passed as error numbers, so reordering
    ''' them changes the codes that get reported.
    ''' </summary>
    Private Enum EError
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
    End Enum
    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()
    End Function

    Private Function ValidateUpdate() As Boolean
        Dim MyUpdate As Boolean

        MyUpdate = Mandatory()

        If MyUpdate Then
            UpdateDate.Value = Now
        End If

        ValidateUpdate = MyUpdate
    End Function

    Private Function ValidateDelete() As Boolean
        ValidateDelete = True
    End Function

    ''' <summary>
    ''' Fields are checked in order: company code, then code, then label. The MyMandatory guard
    ''' means only the first missing field is reported. For example, if CompanyCode and Label are
    ''' both empty, only EMandatoryCompanyCode is raised.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim MyMandatory As Boolean

        MyMandatory = True

        If CompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GSupport", "Mandatory")
            MyMandatory = False
        End If

        If MyMandatory And Code.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GSupport", "Mandatory")
            MyMandatory = False
        End If

        If MyMandatory And Label.Value = "" Then

            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GSupport", "Mandatory")
            MyMandatory = False

        End If

        Mandatory = MyMandatory
    End Function

    ''' <summary>
    ''' Set after the first read of MediaKind. Later changes to SupportType_Code or
    ''' SupportType_CompanyCode therefore do not change the value that is returned.
    ''' </summary>
    Private h_MediaKind_Already As Boolean
    Private h_MediaKind As GDevice.MediaKind
    Public ReadOnly Property MediaKind As GDevice.MediaKind
        Get

            If h_MediaKind_Already Then

                MediaKind = h_MediaKind

            Else
                ' Both an empty support type code and a code with no matching GSupportType leave
                ' the cached kind as Nothing, the type's default.
                If String.IsNullOrEmpty(SupportType_Code.Value) Then
                    h_MediaKind = Nothing
                Else
                    Dim MySupportType = GSupportType.Find(SupportType_CompanyCode.Value, SupportType_Code.Value)
                    If MySupportType Is Nothing Then
                        h_MediaKind = Nothing
                    Else
                        h_MediaKind = MySupportType.Kind
                    End If
                End If
                h_MediaKind_Already = True
                MediaKind = h_MediaKind
            End If


        End Get
    End Property

    ''' <summary>
    ''' Gives the string fields empty values and both dates the creation time. ExternalRef, the
    ''' SupportType fields and Ticket_MinUnit are left as their New instances.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
	
		CompanyCode.Value = ""
        Code.Value = ""
        Label.Value = ""
        Ticket_CompanyCode.Value = ""
        Ticket_Code.Value = ""
        InsertDate.Value = Now
        UpdateDate.Value = Now
        Logo.Value = ""

        Duplicate.Value = CBool(False)
	End Sub
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

End Class

Option Explicit On
Option Strict On

''' <summary>
''' The families of the CRM on DallaBex's families (GFamily); the id is FormatId(company, code).
''' Its members are the customers stored with its id (GB2CCustomerService).
''' </summary>
Public Class GFamilyService
    Inherits Torvozo.Services.ObjectPadService

    Private Shared _myInstance As GFamilyService
    Public Shared ReadOnly Property MyInstance() As GFamilyService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GFamilyService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' A family not yet stored, with the mailing consent a new DallaBex family has.
    ''' </summary>
    Public Function CreateNewFamily(ByVal login As LoginView) As FamilyView
        Dim view As New FamilyView()
        view.MailingAllowed = New DallaBex.GFamily().Mailing.Value
        Return view
    End Function

    Public Overrides Function GetFullView(ByVal login As LoginView, ByVal id As String) As BaseView
        Dim family As New DallaBex.GFamily()
        If String.IsNullOrEmpty(id) OrElse Not GGlobal.MyGGC.FindFamily(GBasic.GGBasic.GetCompanyCodeFromId(id), GBasic.GGBasic.GetCodeFromId(id), family) Then
            Return Nothing
        End If
        Return ToView(family)
    End Function

    Public Overrides Function GetShortView(ByVal login As LoginView, ByVal id As String) As ShortView
        Dim view As FamilyView = TryCast(GetFullView(login, id), FamilyView)
        If view Is Nothing Then Return Nothing
        Return New ShortView(view.Id, view.InternalReference, view.StringRepresentation)
    End Function

    ''' <summary>
    ''' Stores a family: one without id is added under a new code of this cash desk (the view then
    ''' carries its id), else the stored family is changed.
    ''' </summary>
    Public Overrides Function UpdateObject(ByVal login As LoginView, ByVal baseObject As BaseView) As ValidationView
        Dim view As FamilyView = TryCast(baseObject, FamilyView)
        If view Is Nothing Then Return Nothing
        Dim family As New DallaBex.GFamily()
        Dim ok As Boolean
        If String.IsNullOrEmpty(view.Id) Then
            family.CompanyCode.Value = login.CompanyId
            family.Code.Value = GGlobal.NewCode(GGlobal.MyGGC.LastFamilyCode)
            family.InsertDate.Value = Now
            FromView(view, family)
            ok = family.AddNew(True)
            If ok Then
                GGlobal.MyGGC.LastFamilyCode = GGlobal.MyGGC.LastFamilyCode + 1
                view.Id = GBasic.GGBasic.FormatId(family.CompanyCode, family.Code)
                view.InternalReference = family.Code.Value
                view.StringRepresentation = family.Label.Value
            End If
        Else
            ok = GGlobal.MyGGC.FindFamily(GBasic.GGBasic.GetCompanyCodeFromId(view.Id), GBasic.GGBasic.GetCodeFromId(view.Id), family)
            If ok Then
                FromView(view, family)
                ok = family.Update(True)
            End If
        End If
        Return New ValidationView(ok, If(ok, String.Empty, GGlobal.GetExceptionString()))
    End Function

    Private Shared Function ToView(ByVal family As DallaBex.GFamily) As FamilyView
        Dim view As New FamilyView()
        view.Id = GBasic.GGBasic.FormatId(family.CompanyCode.Value.Trim(), family.Code.Value.Trim())
        view.InternalReference = family.Code.Value.Trim()
        view.Name = family.Label.Value.Trim()
        view.ExternalReference = family.FExternalRef.Value.Trim()
        view.FamilyTypeId = family.FamilyType_ListCode.Value.Trim()
        view.MailingAllowed = family.Mailing.Value
        view.StringRepresentation = view.Name
        Return view
    End Function

    Private Shared Sub FromView(ByVal view As FamilyView, ByVal family As DallaBex.GFamily)
        family.Label.Value = If(view.Name, "")
        family.FExternalRef.Value = If(view.ExternalReference, "")
        family.FamilyType_ListCode.Value = If(view.FamilyTypeId, "")
        family.Mailing.Value = view.MailingAllowed
    End Sub

End Class

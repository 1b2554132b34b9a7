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

    ' The text filters of each cashier's pad, by column (DallaBex's family pad takes * as joker).
    Private ReadOnly _textFilters As New Dictionary(Of String, Dictionary(Of String, GBasic.GBString))

    ''' <summary>
    ''' Keeps the text filters given (an empty text lifts the filter of its column).
    ''' </summary>
    Public Overrides Function SetFilters(ByVal login As LoginView, ByVal filters As Torvozo.Services.FilterView()) As ValidationView
        Dim textFilters As New Dictionary(Of String, GBasic.GBString)
        If filters IsNot Nothing Then
            For Each filter As Torvozo.Services.FilterView In filters
                Dim text As String = TryCast(filter.Value, String)
                If Not String.IsNullOrEmpty(text) Then textFilters(filter.Id) = New GBasic.GBString(text)
            Next
        End If
        _textFilters(login.UserId) = textFilters
        Return New ValidationView(True)
    End Function

    ''' <summary>
    ''' The columns of DallaBex's family pad; the id is the key.
    ''' </summary>
    Public Overrides Function GetColumnsToDisplay() As Torvozo.Services.ColumnToDisplayView()
        Return New Torvozo.Services.ColumnToDisplayView() { _
            New Torvozo.Services.ColumnToDisplayView("Id", "Id", GetType(String), Nothing, True), _
            New Torvozo.Services.ColumnToDisplayView("Name", "Name", GetType(String), Nothing, False), _
            New Torvozo.Services.ColumnToDisplayView("FamilyHeadName", "FamilyHeadName", GetType(String), Nothing, False), _
            New Torvozo.Services.ColumnToDisplayView("Code", "Code", GetType(String), Nothing, False), _
            New Torvozo.Services.ColumnToDisplayView("ExternalRef", "ExternalRef", GetType(String), Nothing, False)}
    End Function

    ''' <summary>
    ''' Pages of 50 families, as DallaBex's pad reads them; at least one.
    ''' </summary>
    Public Overrides Function GetPagesQuantity(ByVal login As LoginView) As Integer
        Dim total As Integer = GGlobal.MyGGC.GetTotalFamiliesNumber(New GBasic.GBString(login.CompanyId))
        Return Math.Max(1, (total + 49) \ 50)
    End Function

    Public Overrides Function GetDataTable(ByVal login As LoginView, ByVal currentPageNumber As Integer) As System.Data.DataTable
        Dim table As System.Data.DataTable = Nothing
        Dim filteredObjectsNumber As Integer
        Dim textFilters As Dictionary(Of String, GBasic.GBString) = Nothing
        If Not _textFilters.TryGetValue(login.UserId, textFilters) Then textFilters = New Dictionary(Of String, GBasic.GBString)
        If Not GGlobal.MyGGC.UpdateFamiliesPadTable(New GBasic.GBString(login.CompanyId), textFilters, New Dictionary(Of String, GBasic.GBString), _
                New Dictionary(Of String, GBasic.GDeclaration.ESortDirection), currentPageNumber, table, filteredObjectsNumber) Then
            Return Nothing
        End If
        Return table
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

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
        view.Id = GGlobal.NewId(login.CompanyId)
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
    ''' Stores a family: one not stored yet is added under a new code of this cash desk (the view
    ''' then carries its id), else the stored family is changed.
    ''' </summary>
    Public Overrides Function UpdateObject(ByVal login As LoginView, ByVal baseObject As BaseView) As ValidationView
        Dim view As FamilyView = TryCast(baseObject, FamilyView)
        If view Is Nothing Then Return Nothing
        Dim family As New DallaBex.GFamily()
        Dim ok As Boolean
        If String.IsNullOrEmpty(view.Id) OrElse Not GGlobal.MyGGC.FindFamily(GBasic.GGBasic.GetCompanyCodeFromId(view.Id), GBasic.GGBasic.GetCodeFromId(view.Id), family) Then
            family = New DallaBex.GFamily()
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
            FromView(view, family)
            ok = family.Update(True)
        End If
        Return New ValidationView(ok, If(ok, String.Empty, GGlobal.GetExceptionString()))
    End Function

    ' The services of a cashier's profile (GData's GServiceDef) that the family functions need.
    Private Const _cFamilyManagementService As String = "SCRMFamilyManagement"
    Private Const _cFamilyUpdateService As String = "SCRMFMUpdate"

    ' The text filters of each cashier's pad, by column.
    Private ReadOnly _textFilters As New Dictionary(Of String, Dictionary(Of String, GBasic.GBString))
    ' The pad table last read, whose columns DallaBex has captioned.
    Private _table As System.Data.DataTable

    Public Overrides Function SetFilters(ByVal login As LoginView, ByVal filters As Torvozo.Services.FilterView()) As ValidationView
        _textFilters(login.UserId) = GGlobal.TextFilters(filters)
        Return New ValidationView(True)
    End Function

    ''' <summary>
    ''' Opening the pad needs the family management; adding, changing or deleting a family its
    ''' update.
    ''' </summary>
    Public Overrides Function GetObjectPadRight(ByVal login As LoginView, ByVal [function] As Torvozo.Services.ObjectPadFunctionEnum) As ValidationView
        Select Case [function]
            Case Torvozo.Services.ObjectPadFunctionEnum.Open, Torvozo.Services.ObjectPadFunctionEnum.Select, Torvozo.Services.ObjectPadFunctionEnum.ObjectSelection, _
                    Torvozo.Services.ObjectPadFunctionEnum.Filter, Torvozo.Services.ObjectPadFunctionEnum.Export, Torvozo.Services.ObjectPadFunctionEnum.Print
                Return GGlobal.Allow(login, _cFamilyManagementService)
            Case Else
                Return GGlobal.Allow(login, _cFamilyUpdateService)
        End Select
    End Function

    Public Overrides Function GetObjectRight(ByVal login As LoginView, ByVal shortObject As ShortView, ByVal [function] As Torvozo.Services.ObjectFunctionEnum) As ValidationView
        Return GGlobal.ObjectRight(login, [function], _cFamilyManagementService, _cFamilyUpdateService, _cFamilyUpdateService)
    End Function

    ''' <summary>
    ''' The columns of DallaBex's family pad, captioned as its table; the id is the key.
    ''' </summary>
    Public Overrides Function GetColumnsToDisplay() As Torvozo.Services.ColumnToDisplayView()
        Return GGlobal.Captioned(New Torvozo.Services.ColumnToDisplayView() { _
            New Torvozo.Services.ColumnToDisplayView("Id", "Id", GetType(String), Nothing, True), _
            New Torvozo.Services.ColumnToDisplayView("Name", "Name", GetType(String), Nothing, False), _
            New Torvozo.Services.ColumnToDisplayView("FamilyHeadName", "FamilyHeadName", GetType(String), Nothing, False), _
            New Torvozo.Services.ColumnToDisplayView("Code", "Code", GetType(String), Nothing, False), _
            New Torvozo.Services.ColumnToDisplayView("ExternalRef", "ExternalRef", GetType(String), Nothing, False)}, _table)
    End Function

    ''' <summary>
    ''' All the families of the company, or those the filters let through.
    ''' </summary>
    Public Overrides Function GetObjectsQuantity(ByVal login As LoginView, ByVal filtered As Boolean) As Integer
        If Not filtered Then Return GGlobal.MyGGC.GetTotalFamiliesNumber(New GBasic.GBString(login.CompanyId))
        Dim count As Integer
        Query(login, 1, count)
        Return count
    End Function

    Public Overrides Function GetPagesQuantity(ByVal login As LoginView) As Integer
        Return GGlobal.PagesOf(GetObjectsQuantity(login, True))
    End Function

    Public Overrides Function GetDataTable(ByVal login As LoginView, ByVal currentPageNumber As Integer) As System.Data.DataTable
        Dim count As Integer
        Return Query(login, currentPageNumber, count)
    End Function

    ''' <summary>
    ''' A page of DallaBex's family pad for the cashier's filters (without filter it lists none),
    ''' and the number of families they let through.
    ''' </summary>
    Private Function Query(ByVal login As LoginView, ByVal page As Integer, ByRef filteredObjectsNumber As Integer) As System.Data.DataTable
        Dim table As System.Data.DataTable = Nothing
        Dim textFilters As Dictionary(Of String, GBasic.GBString) = Nothing
        If Not _textFilters.TryGetValue(login.UserId, textFilters) Then textFilters = New Dictionary(Of String, GBasic.GBString)
        If Not GGlobal.MyGGC.UpdateFamiliesPadTable(New GBasic.GBString(login.CompanyId), textFilters, New Dictionary(Of String, GBasic.GBString), _
                New Dictionary(Of String, GBasic.GDeclaration.ESortDirection), page, table, filteredObjectsNumber) Then
            Return Nothing
        End If
        _table = GGlobal.AsDisplayed(table, GetColumnsToDisplay())
        Return _table
    End Function

    ''' <summary>
    ''' The choice list of the family window: the family types, the info list that DallaBex's
    ''' configuration names.
    ''' </summary>
    Public Function GetListItem(ByVal login As LoginView, ByVal family As FamilyView, ByVal dataList As FamilyDataListEnum) As ShortView()
        Return GGlobal.GetInfoListItems(GGlobal.MyGGC.CConfig.FamilyType_CompanyCode, GGlobal.MyGGC.CConfig.FamilyTypeList)
    End Function

    ''' <summary>
    ''' The members of a family: names, whether head of the family, and bond.
    ''' </summary>
    Public Function GetFamilyMembersReport(ByVal login As LoginView, ByVal family As ShortView) As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim table As System.Data.DataTable = GGlobal.ReportTable("FamilyMembers", "Name", "FirstName", "Head", "Bond")
        Dim member As New DallaBex.GMember()
        Dim found As Boolean = family IsNot Nothing AndAlso GGlobal.MyGGC.FindFirstMember(GBasic.GGBasic.GetCompanyCodeFromId(family.Id), GBasic.GGBasic.GetCodeFromId(family.Id), member)
        While found
            Dim client As New DallaBex.GClient()
            If GGlobal.MyGGC.FindClient(member.CompanyCode, member.Client_Code, client) Then
                table.Rows.Add(client.Name.Value.Trim(), client.SurName.Value.Trim(), member.FamilyChef.Value, GGlobal.ListCode(member.FamilyLink_ListCode))
            End If
            member = New DallaBex.GMember()
            found = GGlobal.MyGGC.FindNextMember(member)
        End While
        Return GGlobal.Report(family, table)
    End Function

    Private Shared Function ToView(ByVal family As DallaBex.GFamily) As FamilyView
        Dim view As New FamilyView()
        view.Id = GBasic.GGBasic.FormatId(family.CompanyCode.Value.Trim(), family.Code.Value.Trim())
        view.InternalReference = family.Code.Value.Trim()
        view.Name = family.Label.Value.Trim()
        view.ExternalReference = family.FExternalRef.Value.Trim()
        view.FamilyTypeId = GGlobal.ListCode(family.FamilyType_ListCode)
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

Option Explicit On
Option Strict On

''' <summary>
''' The action pads of the cash desk: GData's ActionPad rows, each holding the MyXaml description
''' that the configurator's designer saves. The main pad of a role is the one the cash-desk
''' preferences name ([DefaultPads] CashDesk, ShiftHistory and Report, [CustomPads] Favorite and Payment).
''' A button's actions are the "ActionId;action;priority;guid" entries of its user tag table
''' (009's GAction), by priority.
''' </summary>
Public Class GActionPadService
    Inherits Torvozo.Services.ActionPadService

    Private Const _cActionIdTag As String = "ActionId"

    Private Shared _myInstance As GActionPadService
    Public Shared ReadOnly Property MyInstance() As GActionPadService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GActionPadService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function GetMainActionPad(login As Torvozo.Services.LoginView, actionPadRole As Torvozo.Services.ActionPadRoleEnum) As Torvozo.Services.ActionPadView
        Dim section As String = "DefaultPads"
        Dim key As String
        Select Case actionPadRole
            Case Torvozo.Services.ActionPadRoleEnum.CashDeskStart
                key = "CashDesk"
            Case Torvozo.Services.ActionPadRoleEnum.CashDesk
                key = "ShiftHistory"
            Case Torvozo.Services.ActionPadRoleEnum.FavoriteCustom
                section = "CustomPads"
                key = "Favorite"
            Case Torvozo.Services.ActionPadRoleEnum.Payments
                section = "CustomPads"
                key = "Payment"
            Case Torvozo.Services.ActionPadRoleEnum.ShiftTourMediumSizeActionPad, Torvozo.Services.ActionPadRoleEnum.ShiftTourMediumSizeActionPadWithHome
                ' The reports window's pad (the only medium-size pad), its buttons of no action
                ' given to the reports.
                key = "Report"
            Case Else
                ' No preference names a pad of the other roles.
                Return Nothing
        End Select
        Dim code As String = ReadPreference(login, section, key)
        If code = "" Then
            Return Nothing
        End If
        Return GetActionPad(login, GBasic.GGBasic.FormatId(CompanyCode(login), code))
    End Function

    Private Shared Function CompanyCode(login As Torvozo.Services.LoginView) As String
        Return If(login IsNot Nothing AndAlso Not String.IsNullOrEmpty(login.CompanyId), login.CompanyId, GGlobal.MyGData.CompanyCode.Value)
    End Function

    ''' <summary>
    ''' A key of the cash-desk preferences where the configurator writes them (009
    ''' HelperModule.GetFolderPath): the cashier's file, the cash desk model's, the cash desk's,
    ''' then the installation's LocalIni\&lt;season&gt;\GUISale.ini; "" when none sets it.
    ''' </summary>
    Friend Shared Function ReadPreference(login As Torvozo.Services.LoginView, section As String, key As String) As String
        Dim season As String = System.IO.Path.Combine(System.IO.Path.Combine(GGlobal.MyGBasic.GLocalPath, "LocalIni"), GGlobal.MyGBasic.ActiveSeasonCode)
        Dim folder As String
        If GGlobal.MyGData.GDConfig.SaleProfileWithInventory.Value Then
            folder = System.IO.Path.Combine(System.IO.Path.Combine(GGlobal.MyGBasic.GPath, "Ini"), "GUISale")
        Else
            folder = System.IO.Path.Combine(System.IO.Path.Combine(season, "GUISale"), CompanyCode(login))
        End If
        Dim files As New List(Of String)()
        If login IsNot Nothing AndAlso Not String.IsNullOrEmpty(login.UserId) Then
            files.Add(System.IO.Path.Combine(System.IO.Path.Combine(folder, "User"), GBasic.GGBasic.GetCodeFromId(login.UserId).Value & ".ini"))
        End If
        Dim model As String = GGCashDeskService.MyInstance.CashDesk.CashDeskModel_Code.Value
        If Not String.IsNullOrEmpty(model) Then
            files.Add(System.IO.Path.Combine(System.IO.Path.Combine(folder, "CashDeskModel"), model & ".ini"))
        End If
        files.Add(System.IO.Path.Combine(folder, "GUISale.ini"))
        files.Add(System.IO.Path.Combine(season, "GUISale.ini"))
        For Each file As String In files
            Dim value As String = Nothing
            If New GBasic.GConfig(file).ReadString(section, key, "", value) AndAlso value <> "" Then
                Return value
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' The pad of that id (company code and code); the view holds its XML.
    ''' </summary>
    Public Overrides Function GetActionPad(login As Torvozo.Services.LoginView, actionPadId As String) As Torvozo.Services.ActionPadView
        Dim pad As New GData.GActionPad()
        If String.IsNullOrEmpty(actionPadId) OrElse Not pad.Find(GBasic.GGBasic.GetCompanyCodeFromId(actionPadId).Value, GBasic.GGBasic.GetCodeFromId(actionPadId).Value) Then
            Return Nothing
        End If
        Dim view As New Torvozo.Services.ActionPadView()
        view.Id = GBasic.GGBasic.FormatId(pad.CompanyCode, pad.Code)
        view.StringRepresentation = pad.Label.Value
        view.XmlMedium = Torvozo.Services.XmlMediumEnum.String
        view.Value = pad.XMLDescription
        Return view
    End Function

    ''' <summary>
    ''' The action the button's action id names, then those of its user tag table by priority (the
    ''' table's keys come lower-cased); the value of an entry holds its reference ids.
    ''' </summary>
    Public Overrides Function GetActionInfos(login As Torvozo.Services.LoginView, actionId As String, userTagTable As System.Collections.Specialized.StringDictionary) As Torvozo.Services.ActionInfoView()
        Dim infos As New List(Of Torvozo.Services.ActionInfoView)()
        Dim action As Torvozo.Services.ActionPadActionEnum
        If Not String.IsNullOrEmpty(actionId) AndAlso [Enum].TryParse(actionId, True, action) Then
            infos.Add(New Torvozo.Services.ActionInfoView(actionId, action.ToString(), action))
        End If
        If userTagTable IsNot Nothing Then
            Dim tagged As New SortedList(Of String, Torvozo.Services.ActionInfoView)()
            For Each key As String In userTagTable.Keys
                Dim parts As String() = GData.GActionPad.SplitIds(key)
                Dim priority As Integer
                If parts IsNot Nothing AndAlso parts.Length > 2 AndAlso String.Compare(parts(0), _cActionIdTag, True) = 0 AndAlso
                        [Enum].TryParse(parts(1), True, action) AndAlso Integer.TryParse(parts(2), priority) Then
                    Dim info As New Torvozo.Services.ActionInfoView(key, action.ToString(), action)
                    info.ReferenceIds = GData.GActionPad.SplitIds(userTagTable(key))
                    tagged.Add(priority.ToString("D10") & key, info)
                End If
            Next
            infos.AddRange(tagged.Values)
        End If
        Return infos.ToArray()
    End Function
End Class

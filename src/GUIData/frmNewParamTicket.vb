Option Strict Off
Option Explicit On
''' <summary>
''' Creates the parameters of a ticket in a price group (GParamTicket), empty or, with Copy, as a
''' copy of Param_Ticket (whose keys the list fills, CodeTicket naming it) with its link tickets,
''' more infos, printing formats and supports; the new one then opens in mdiTicket.
''' </summary>
Friend Class frmNewParamTicket
	Inherits System.Windows.Forms.Form

	Public Copy As Boolean
	Public CodeTicket As String = ""
	Public Param_Ticket As New GData.GParamTicket

	' The ticket of each cmbTicket entry: code, company code and minimum unit.
	Private Tickets As New List(Of GData.GTicket)

	Private Enum ELabel
		ETitle
		ETitleCopy
		ETicket
		EPriceGroup
	End Enum

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	Private Function FindMsg(ByVal Label As ELabel) As String
		Return GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDNewParamTicket, Label)
	End Function

	Private Sub frmNewParamTicket_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim RS As GBasic.GMDBResultSet = Nothing
		Dim Nbr As Integer
		Dim SQL As String = "SELECT Code, MinUnit, MaxUnit, CompanyCode, Label FROM Ticket"
		SQL = SQL & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
		SQL = SQL & " ORDER BY Code, MinUnit, CompanyCode"
		If UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQL, RS, Nbr) Then
			Do While Not RS.EOF
				Dim t As New GData.GTicket
				t.Code.SQLToVB(RS.rdoColumns("Code").Value)
				t.CompanyCode.SQLToVB(RS.rdoColumns("CompanyCode").Value)
				t.MinUnit = CShort(RS.rdoColumns("MinUnit").Value)
				Tickets.Add(t)
				cmbTicket.Items.Add(t.Code.Value & " " & CStr(t.MinUnit) & ".." & CStr(RS.rdoColumns("MaxUnit").Value) & " " & Trim(CStr(RS.rdoColumns("Label").Value)))
				If Copy AndAlso t.Code.Value = Param_Ticket.Ticket_Code.Value AndAlso t.CompanyCode.Value = Param_Ticket.Ticket_CompanyCode.Value AndAlso t.MinUnit = Param_Ticket.Ticket_MinUnit Then
					cmbTicket.SelectedIndex = cmbTicket.Items.Count - 1
				End If
				RS.MoveNext()
			Loop
			RS.Close()
		End If
		GComboPriceGroup.SetItemList(GData.GPriceGroup.MakeItemList(GGlobal.UI.Company, GGlobal.UI.Company.IsOtherConfigSuppliers))
		If Copy Then GComboPriceGroup.SelectItemByCodeAndSuffix(Param_Ticket.PriceGroup_Code.Value, Param_Ticket.PriceGroup_CompanyCode.Value)

		If Copy Then
			Me.Text = FindMsg(ELabel.ETitleCopy) & " " & CodeTicket
		Else
			Me.Text = FindMsg(ELabel.ETitle)
		End If
		lblTicket.Text = FindMsg(ELabel.ETicket)
		lblPriceGroup.Text = FindMsg(ELabel.EPriceGroup)
		cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
		cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
		UpdateContext()
	End Sub

	Private Sub UpdateContext()
		cmdOK.Enabled = cmbTicket.SelectedIndex >= 0 And GComboPriceGroup.SelectedIndex >= 0
	End Sub

	Private Sub Field_Changed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbTicket.SelectedIndexChanged, GComboPriceGroup.SelectedIndexChanged
		UpdateContext()
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim Source As New GData.GParamTicket
		Dim NewParamTicket As New GData.GParamTicket
		Dim Ticket As GData.GTicket = Tickets(cmbTicket.SelectedIndex)
		Dim Ok As Boolean = True

		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		' A copy starts from every setting of its source; only the keys change.
		If Copy Then
			Ok = UpgradeSupport.GDataGDGlobal_definst.GD.FindParamTicket(Param_Ticket.PriceGroup_CompanyCode, Param_Ticket.PriceGroup_Code, Param_Ticket.Ticket_CompanyCode, Param_Ticket.Ticket_Code, Param_Ticket.Ticket_MinUnit, Source)
			If Ok Then Ok = UpgradeSupport.GDataGDGlobal_definst.GD.FindParamTicket(Param_Ticket.PriceGroup_CompanyCode, Param_Ticket.PriceGroup_Code, Param_Ticket.Ticket_CompanyCode, Param_Ticket.Ticket_Code, Param_Ticket.Ticket_MinUnit, NewParamTicket)
		ElseIf UpgradeSupport.GDataGDGlobal_definst.GD.FindTicket(Ticket.CompanyCode, Ticket.Code, Ticket.MinUnit, Ticket) Then
			' A new entry has its ticket's tax (EXO for a new ticket), which the editor requires.
			NewParamTicket.Tax_CompanyCode.Value = Ticket.Tax_CompanyCode.Value
			NewParamTicket.TaxCode.Value = Ticket.TaxCode.Value
		End If
		If Ok Then
			NewParamTicket.CompanyCode.Value = GGlobal.UI.Company.Code.Value
			NewParamTicket.Ticket_Code.Value = Ticket.Code.Value
			NewParamTicket.Ticket_CompanyCode.Value = Ticket.CompanyCode.Value
			NewParamTicket.Ticket_MinUnit = Ticket.MinUnit
			NewParamTicket.PriceGroup_Code.Value = GComboPriceGroup.GetSelectedCode
			NewParamTicket.PriceGroup_CompanyCode.Value = GComboPriceGroup.GetSelectedSuffix
			NewParamTicket.ExternalRef.Value = ""

			UpgradeSupport.GDataGDGlobal_definst.GD.BeginTransaction()
			Ok = NewParamTicket.AddNew(False)
			If Ok And Copy Then Ok = NewParamTicket.CopyLinkTickets(Source, False)
			If Ok And Copy Then Ok = NewParamTicket.CopyMoreInfos(Source, False)
			If Ok And Copy Then Ok = NewParamTicket.CopyPrintingFormats(Source, False)
			If Ok And Copy Then Ok = NewParamTicket.CopySupports(Source, False)
			UpgradeSupport.GDataGDGlobal_definst.GD.EndTransaction(Ok)
		End If
		Me.Cursor = System.Windows.Forms.Cursors.Default

		If Ok Then
			Dim Editor As New mdiTicket
			Editor.TicketOrParamTicket = False
			Editor.ParamTicks.Add(NewParamTicket)
			GGlobal.ShowAction = GGlobal.EShowAction.ECloseList
			Editor.Show()
			Me.Close()
		Else
			GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True)
		End If
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' Back to the list when the program goes back to lists after an edit.
		If GGlobal.UI.ReturnList Then GGlobal.ShowAction = GGlobal.EShowAction.EShowList
		Me.Close()
	End Sub
End Class

Option Strict Off
Option Explicit On

Imports TorvoZo.Windows.Forms
Imports TorvoZo.Resources
Imports TorvoZo.Resources.CashDeskServices
Imports GData
Imports GDta
Imports GUI
Imports GBasic
Imports GData.GDeclaration.EPFType
Imports GUI.GDeclaration.ETypeMessageBox
Imports GUI.GDeclaration.EGGUIDglobalMessages
''' <summary>
''' Settings form for receipt or duplicate print formats, with Receipt picking the mode. Each grid
''' has an array (XR, XD, XC) bound to it and a row count (nbrR, nbrD, nbrC) that must stay equal to
''' the array's rows. Saving reads the arrays, not the grid cells.
''' </summary>
Friend Class mdiReceipt
	Inherits System.Windows.Forms.Form
	Public Receipt As Boolean 'True -> receipt; False -> duplicate
	' Global messages (GTranslator.GetGlobalMessage) of the receipt grids' captions and buttons.
	Private Const EMNLNCompany As GUI.GDeclaration.EGGUIDglobalMessages = GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode
	Private Const ELSAddButton As GUI.GDeclaration.EGGUIDglobalMessages = GUI.GDeclaration.EGGUIDglobalMessages.EGUAdd
	Private Const ELSDeleteButton As GUI.GDeclaration.EGGUIDglobalMessages = GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete
	Private Const EMNLReadOnly As GUI.GDeclaration.EGGUIDglobalMessages = GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly
	Private Const EMNLValid As GUI.GDeclaration.EGGUIDglobalMessages = GUI.GDeclaration.EGGUIDglobalMessages.EGUOK
	Private Const EMNLCancelButton As GUI.GDeclaration.EGGUIDglobalMessages = GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel
	Private Const EMNLHelpButton As GUI.GDeclaration.EGGUIDglobalMessages = GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp
	Dim MDIKey As String
	Dim Modify As Boolean
	Const REC As Short = 0
	Const DUP As Short = 1
	Dim MSupportLabel As String
	''' <summary>
	''' Column indexes of the XR, XD and XC arrays bound to the grids.
	''' </summary>
	Const CPRCODE As Short = 0 'For the ADO Recordset
	Const CPRCOMPANY As Short = 1
	Const CEMET As Short = 2
	Const CSUPP As Short = 3
	Const CPRLABEL As Short = 4
	Dim XR As New GUI.GXArray 'Array of information in grid for receipt
	Dim XD As New GUI.GXArray 'Array of information in grid for dupplicate in sale
	Dim XC As New GUI.GXArray 'Array of information in grid for dupplicate in cancel
	Dim nbrD As Integer 'nbr of print lines in the duplicate grid
	Dim nbrR As Integer 'nbr of print lines in the receipt grid
	Dim nbrC As Integer 'nbr of print lines in the duplicate grid in the cancel case
	Dim AllowUpd As Boolean
	''' <summary>
	''' Message numbers passed with 67 to MMessage.FindMessage, so each value must match an entry in
	''' that message set.
	''' </summary>
	Private Enum ELabel
		ETitleRec = 0
		EColPRCode = 1
		EColPRLabel = 2
		ELlblSupport = 6
		ELlblPrintingFormatrec = 7
		ELlblPrintingFormat = 8
		EColPREmet = 11
		ETitleDup = 12
		ELlblPrintingFormatDup = 13
		EIndefini = 14
		EColPRSupport = 15
		ELlblCPrintingFormatDup = 16
		EtabSale = 17
		EtabCancel = 18
		ElblCancelFormat = 19
	End Enum
	
	''' <summary>
	''' Registers the form in the main form's MDI list before Load runs. Receipt is not read here,
	''' so callers can set it after New.
	''' </summary>
	Public Sub New()
		MyBase.New()
		InitializeComponent()
		Me.MdiParent = GGlobal.mdiMainForm
		GGlobal.mdiMainForm.Show()
		Form_Initialize_Renamed()
	End Sub
	
	Private Sub AddPrint(ByVal cmdAdd As System.Windows.Forms.Button, ByVal cmdDelete As System.Windows.Forms.Button, ByVal lstBox As System.Windows.Forms.ListBox, ByVal TDBGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal X As GUI.GXArray, ByRef Nbr As Integer)
		
		Dim semet As String
		Dim Supp As String
		Dim Label As String
		
		Modify = True
		Dim oI As GBasic.GItem = lstBox.SelectedItem
		If oI Is Nothing Then Exit Sub
		' Fills CEMET, CSUPP and CPRLABEL from the item label. Code and company come from the item
		' itself.
		makeLstPrint(lstBox, oI, Supp, semet, Label)
		
		' Nbr is the row count, and the new row always goes at index Nbr-1, the end of the grid.
		' Example: with 2 rows, Nbr becomes 3 and X gains row 2.
		Nbr = Nbr + 1
		If Nbr <> 1 Then
			' Commits any pending grid edit before the bound array grows.
			TDBGrid.Update()
			X.Insert(1, Nbr - 1)
		Else 'Add the first line in the grid
			' The first row sizes the array to one row of five columns instead of inserting.
			X.Redim(0, Nbr - 1, 0, 4)
		End If
		
		X.Value(Nbr - 1, CSUPP) = Supp
		X.Value(Nbr - 1, CEMET) = semet
		X.Value(Nbr - 1, CPRCODE) = oI.Code
		X.Value(Nbr - 1, CPRLABEL) = Label
		X.Value(Nbr - 1, CPRCOMPANY) = oI.Suffix
		
		TDBGrid.Bookmark = Nbr - 1
		' Taking the item out keeps the available list and the grid disjoint, the same rule
		' LoadLst*Print applies through FindInGrid.
		lstBox.Items.RemoveAt(lstBox.SelectedIndex)
		lstBox.SelectedIndex = -1
		cmdAdd.Enabled = False
		cmdDelete.Enabled = True
		
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
	
	Private Sub DeletePrint(ByVal TDBGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal lstBox As System.Windows.Forms.ListBox, ByVal XArray As GUI.GXArray, ByVal cmdDelete As System.Windows.Forms.Button, ByRef Nbr As Integer)
		' Any error during deletion ends the method silently at L0.
		On Error GoTo L0
		Dim Ind As Integer
		
		' Nothing changes unless the user confirms.
		If GMessageBox.Display(ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
			Modify = True
			
			'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid.Bookmark. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Ind = TDBGrid.Bookmark
			
			'The whole line corresponding to the bookmark is to delete
			'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid.Columns.Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Dim oEmett As String = TDBGrid.Columns(3).Text
			'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid.Columns.Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Dim oSuppl As String = TDBGrid.Columns(2).Text
			'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid.Columns.Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Dim oLablCode As String = TDBGrid.Columns(0).Text
			'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid.Columns.Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Dim oLablLabl As String = TDBGrid.Columns(4).Text
			
			Nbr = Nbr - 1
			' Update runs only while rows remain.
			If Nbr <> 0 Then TDBGrid.Update()
			' Nbr is already lowered here. The bookmark then moves to the previous row, or to the
			' new first row after row 0 is deleted.
			XArray.Delete(1, Ind)
			If Nbr > 0 Then
				If Ind > 0 Then
					TDBGrid.Bookmark = Ind - 1
				Else
					TDBGrid.Bookmark = 0
				End If
			End If
			
			
			' The available lists are rebuilt from the arrays rather than having one item put
			' back, so the removed format reappears in query order. In duplicate mode both lists
			' are rebuilt, whichever grid changed.
			TDBGrid.Refresh()
			If Receipt Then
				LoadLstRPrint()
			Else
				LoadLstDPrint()
				LoadLstCPrint()
			End If
			
			If Nbr = 0 Then cmdDelete.Enabled = False
		End If
		
L0: 
	End Sub
	
	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		' The help topic follows the mode.
		If Receipt Then
			GGlobal.mHelp.DisplayTopic(CInt(Me.Handle.ToInt32), "GUIData_Receipt.htm")
		Else
			GGlobal.mHelp.DisplayTopic(CInt(Me.Handle.ToInt32), "GUIData_Duplicate.htm")
		End If
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		Dim gem As GErrorMessage = New GErrorMessage
		Dim IsSQLSuccesful As Boolean = True
		
		mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		' SaveD runs only while the flag is True, and SaveC only after SaveD succeeded. The final
		' flag is what EndTransaction receives, so sale and cancel duplicates are saved together
		' or not at all.
		UpgradeSupport.GDataGDGlobal_definst.GD.BeginTransaction()
		If Receipt Then
			IsSQLSuccesful = SaveR()
		Else
			If IsSQLSuccesful Then IsSQLSuccesful = SaveD()
			If IsSQLSuccesful Then IsSQLSuccesful = SaveC()
		End If
		UpgradeSupport.GDataGDGlobal_definst.GD.EndTransaction(IsSQLSuccesful)
		
		mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
		If IsSQLSuccesful Then
			' Modify is cleared before Close so the Closing handler does not ask about changes
			' that were just saved.
			Modify = False
			Close()
		Else
			GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error)
		End If
	End Sub
	
	Private Function SaveR() As Boolean
		Dim ipf As GData.GPrintingFormat
		Dim cpf As GBasic.GBString = New GBasic.GBString
		Dim csup As GBasic.GBString = New GBasic.GBString
		Dim i As Short
		Dim IsSQLSuccesful As Boolean = True
		
		
		'Utilisation d'un tableau temporaire pour le set_valueValue sur la grille
		TDBGridRPrint.Update() 'Valide les donnÃ©es du tableau avant toute sauvegarde
		
		UI.Company.ReceiptSupport_Code.Value = GcmbRSupport.GetSelectedCode
		UI.Company.ReceiptSupport_CompanyCode.Value = GcmbRSupport.GetSelectedSuffix
		IsSQLSuccesful = UI.Company.Update(False)
		
		
		If IsSQLSuccesful Then
			' All receipt links are deleted and then rebuilt from XR, so the stored set matches
			' the grid row for row. A relink that fails midway leaves a half-rebuilt set, which
			' the single transaction opened in cmdOk_Click is there to discard.
			IsSQLSuccesful = UI.Company.DeleteAllLinkReceiptPrintingFormat(False)
		End If
		
		If IsSQLSuccesful Then
			For i = 0 To nbrR - 1
				'Instanciation de la classe GPrintingFormat pour se faire passer ipf
				ipf = New GData.GPrintingFormat
				'cpf et csup represente le code de print format et le code type de imprimante
				cpf.Value = CStr(XR.Value(i, 0))
				' Column 1 holds the company code (CPRCOMPANY), and it goes in as the first
				' argument. Column 0 holds the format code. Together they are the key
				' FindPrintingFormat looks up.
				csup.Value = CStr(XR.Value(i, 1))
				IsSQLSuccesful = UpgradeSupport.GDataGDGlobal_definst.GD.FindPrintingFormat(csup, cpf, ipf)
				
				
				If IsSQLSuccesful Then IsSQLSuccesful = UI.Company.LinkReceiptPrintingFormat(ipf, False)
				If Not IsSQLSuccesful Then Exit For
			Next 
		End If
		SaveR = IsSQLSuccesful
	End Function
	
	Private Function SaveD() As Boolean
		Dim ipf As GData.GPrintingFormat
		Dim cpf As GBasic.GBString = New GBasic.GBString
		Dim csup As GBasic.GBString = New GBasic.GBString
		Dim i As Short
		Dim IsSQLSuccesful As Boolean = True
		
		
		'Utilisation d'un tableau temporaire pour le set_valueValue sur la grille
		TDBGridDPrint.Update() 'Valide les donnÃ©es du tableau avant toute sauvegarde
		' Same steps as SaveR for the sale duplicate: store the support, delete all EDuplicateSale
		' links, then relink the XD rows in grid order.
		UI.Company.DuplicateSupport_CompanyCode.Value = GcmbDSupport.GetSelectedSuffix
		
		UI.Company.DuplicateSupport_Code.Value = GcmbDSupport.GetSelectedCode
		IsSQLSuccesful = UI.Company.Update(False)
		
		If IsSQLSuccesful Then
			IsSQLSuccesful = UI.Company.DeleteAllLinkDuplicatePrintingFormat(GData.GDeclaration.EPFType.EPFTSale, False)
		End If
		If IsSQLSuccesful Then
			For i = 0 To nbrD - 1
				'Instanciation de la classe GPrintingFormat pour se faire passer ipf
				ipf = New GData.GPrintingFormat
				'cpf et csup represente le code de print format et le code type de imprimante
				cpf.Value = CStr(XD.Value(i, 0))
				csup.Value = CStr(XD.Value(i, 1))
				'Recherche du format d'imprime
				IsSQLSuccesful = UpgradeSupport.GDataGDGlobal_definst.GD.FindPrintingFormat(csup, cpf, ipf)
				If IsSQLSuccesful Then IsSQLSuccesful = UI.Company.LinkDuplicatePrintingFormat(ipf, GData.GDeclaration.EPFType.EPFTSale, False)
				
				If Not IsSQLSuccesful Then Exit For
			Next 
		End If
		SaveD = IsSQLSuccesful
	End Function
	
	Private Function SaveC() As Boolean
		Dim ipf As GData.GPrintingFormat
		'UPGRADE_NOTE: csup a été mis à niveau vers csup_Renamed. Cliquez ici pour en savoir plus : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
		Dim cpf, csup_Renamed As GBasic.GBString
		Dim i As Short
		Dim IsSQLSuccesful As Boolean = True
		
		
		cpf = New GBasic.GBString
		'UPGRADE_WARNING: Couldn't resolve default property of object csup. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		csup_Renamed = New GBasic.GBString
		
		'Utilisation d'un tableau temporaire pour le set_valueValue sur la grille
		TDBGridCPrint.Update() 'Valide les donnÃ©es du tableau avant toute sauvegarde
		' Same steps for the cancel duplicate, with EDuplicateCancel links and the XC rows.
		UI.Company.CDuplicateSupport_CompanyCode.Value = GcmbCSupport.GetSelectedSuffix
		UI.Company.CDuplicateSupport_Code.Value = GcmbCSupport.GetSelectedCode
		IsSQLSuccesful = UI.Company.Update(False)
		
		If IsSQLSuccesful Then
			IsSQLSuccesful = UI.Company.DeleteAllLinkDuplicatePrintingFormat(GData.GDeclaration.EPFType.EPFTCancel, False)
		End If
		If IsSQLSuccesful Then
			For i = 0 To nbrC - 1
				'Instanciation de la classe GPrintingFormat pour se faire passer ipf
				ipf = New GData.GPrintingFormat
				'cpf et csup represente le code de print format et le code type de imprimante
				'UPGRADE_WARNING: Couldn't resolve default property of object XC.Value(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				cpf.Value = CStr(XC.Value(i, 0))
				'UPGRADE_WARNING: Couldn't resolve default property of object XC.Value(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				'UPGRADE_WARNING: Couldn't resolve default property of object csup. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				csup_Renamed.Value = CStr(XC.Value(i, 1))
				'Recherche du format d'imprime
				'UPGRADE_WARNING: Couldn't resolve default property of object csup. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				IsSQLSuccesful = UpgradeSupport.GDataGDGlobal_definst.GD.FindPrintingFormat(csup_Renamed, cpf, ipf)
				If IsSQLSuccesful Then IsSQLSuccesful = UI.Company.LinkDuplicatePrintingFormat(ipf, GData.GDeclaration.EPFType.EPFTCancel, False)
				If Not IsSQLSuccesful Then Exit For
			Next 
		End If
		SaveC = IsSQLSuccesful
	End Function
	
	''' <summary>
	''' Runs on every activation and puts each filled grid back on its first row. In duplicate mode
	''' with cancel rows, focus ends on GcmbCSupport because that block runs last. Errors here are
	''' ignored.
	''' </summary>
	Private Sub mdiReceipt_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		On Error Resume Next
		If nbrR > 0 Then
			GcmbRSupport.Focus()
			TDBGridRPrint.Bookmark = 0
			TDBGridRPrint.Refresh()
		ElseIf nbrD > 0 Then 
			GcmbDSupport.Focus()
			TDBGridDPrint.Bookmark = 0
			TDBGridDPrint.Refresh()
		End If
		If nbrC > 0 Then
			GcmbCSupport.Focus()
			TDBGridCPrint.Bookmark = 0
			TDBGridCPrint.Refresh()
		End If
		
	End Sub
	
	Private Sub Form_Initialize_Renamed()
		'UPGRADE_WARNING: Couldn't resolve default property of object mdiMainForm.MDIKey. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		MDIKey = Trim(Str(GGlobal.mdiMainForm.MDIKey))
		GGlobal.mdiMainForm.MDIs.Add(Me, MDIKey, Nothing, Nothing)
		'UPGRADE_WARNING: Couldn't resolve default property of object mdiMainForm.MDIKey. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		GGlobal.mdiMainForm.MDIKey = GGlobal.mdiMainForm.MDIKey + 1
	End Sub
	
	''' <summary>
	''' Receipt must be set before the form loads. It picks the panel or the tabs, the right
	''' checked, the queries, the texts and the icons.
	''' </summary>
	Private Sub mdiReceipt_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim Cancel As Short = 1
		' The designer size becomes the smallest size the form can shrink to.
		Me.MinimumSize = Me.Size
		mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
		GGlobal.mdiMainForm.CenterMDI(Me)
		'UPGRADE_WARNING: Could not resolve the default property of object MSupportLabel. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		MSupportLabel = MMessage.FindMessage(67, CShort(ELabel.EIndefini))
		If Cancel = 0 Then
			mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		
		' AllowUpd must be known before LoadMessage, which appends the read-only text to the title
		' from it.
		If Receipt Then
			AllowUpd = UI.Cashier.Allow("SGDReceiptUpd")
		Else
			AllowUpd = UI.Cashier.Allow("SGDDuplicataUpd")
		End If
		
		LoadIcon()
		
		LoadMessage()
		
		If Receipt Then
			'Receipt
			PanelReceipt.Visible = True
			' In receipt mode PanelReceipt covers the tabs. In duplicate mode it is hidden behind
			' them.
			PanelReceipt.BringToFront()
			LoadCombo(GcmbRSupport)
			' Grid before list, since LoadLst*Print leaves out formats already in the grid array.
			LoadGridR(TDBGridRPrint, XR, cmdRDelete) 'Load the grid with existing values in the database
			LoadLstRPrint() 'Load the list aller with all the printingFormat within schema
			' The combo must be filled by LoadCombo before the stored support can be selected in
			' it.
			GcmbRSupport.SelectItemByCodeAndSuffix(UI.Company.ReceiptSupport_Code.Value, UI.Company.ReceiptSupport_CompanyCode.Value)
			picReceipt.Visible = True
			picDuplicate.Visible = False
			picCancel.Visible = False
		Else
			'Duplicate
			PanelReceipt.Visible = False
			PanelReceipt.SendToBack()
			LoadCombo(GcmbDSupport)
			LoadCombo(GcmbCSupport)
			LoadGridD(TDBGridDPrint, XD, cmdDDelete)
			LoadLstDPrint()
			LoadGridC(TDBGridCPrint, XC, cmdCDelete)
			LoadLstCPrint()
			GcmbDSupport.SelectItemByCodeAndSuffix(UI.Company.DuplicateSupport_Code.Value, UI.Company.DuplicateSupport_CompanyCode.Value)
			GcmbCSupport.SelectItemByCodeAndSuffix(UI.Company.CDuplicateSupport_Code.Value, UI.Company.CDuplicateSupport_CompanyCode.Value)
			picReceipt.Visible = False
			picDuplicate.Visible = True
			picCancel.Visible = True
		End If
		
		mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
		' Without update rights OK is disabled, so nothing on the form can be saved.
		If Not AllowUpd Then
			cmdDDelete.Enabled = False
			cmdRDelete.Enabled = False
			cmdOk.Enabled = False
		End If
		Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
		' Cleared last so that filling and selecting during load does not count as a user change.
		Modify = False
		
	End Sub
	
	Private Sub mdiReceipt_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		Dim Unload As New GMessageBox
		
		' Only a No answer keeps the form open, and without update rights no question is asked.
		' Saving happens only in cmdOk_Click.
		If Modify And AllowUpd Then
			If GMessageBox.Display(ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
				e.Cancel = True
				Exit Sub
			End If
		End If
		
		' Combo disposal errors are ignored so the MDI key below is still removed.
		On Error Resume Next
		GcmbRSupport.Dispose()
		GcmbDSupport.Dispose()
		GcmbCSupport.Dispose()
		On Error GoTo 0
		
		If mdiMainForm.MDIs.Contains(MDIKey) Then
			mdiMainForm.MDIs.Remove(MDIKey)
		End If
		Modify = False
	End Sub
	
	Private Sub LoadCombo(ByVal cmb As GXComboBox.GComboBox)
		Dim qdf As String
		
		qdf = " SELECT Code, CompanyCode, Label"
		qdf = qdf & " FROM Support "
		' Only supports of the configured company codes are offered.
		qdf = qdf & " WHERE CompanyCode " & UI.Company.ConfigCodeToSQLEgal(True)
		qdf = qdf & " ORDER BY Code,CompanyCode, Label"
		cmb.SetItemList(GGData.MakeItemList(True, UI.Company.IsOtherConfigSuppliers, qdf, "Code", "CompanyCode", "Label"))
	End Sub
	
	Private Sub LoadIcon()
		If Receipt Then
			Me.Icon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Receipt")
		Else
			Me.Icon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Duplicate")
		End If
		Me.picReceipt.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Receipt", 32, 32)
		Me.picDuplicate.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Duplicate", 32, 32)
		Me.picCancel.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Product-Cancel", 32, 32)
	End Sub
	
	Private Sub LoadMessage()
		
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGridRPrint.Columns.Caption. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		TDBGridRPrint.Columns(3).Caption = MMessage.FindMessage(67, CShort(ELabel.EColPRSupport))
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGridRPrint.Columns.Caption. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		TDBGridRPrint.Columns(2).Caption = MMessage.FindMessage(67, CShort(ELabel.EColPREmet))
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGridRPrint.Columns.Caption. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		TDBGridRPrint.Columns(0).Caption = MMessage.FindMessage(67, CShort(ELabel.EColPRCode))
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGridRPrint.Columns.Caption. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		TDBGridRPrint.Columns(1).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EMNLNCompany)
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGridRPrint.Columns.Caption. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		TDBGridRPrint.Columns(4).Caption = MMessage.FindMessage(67, CShort(ELabel.EColPRLabel))
		
		lblRSupport.Text = MMessage.FindMessage(67, CShort(ELabel.ELlblSupport))
		cmdRDelete.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(ELSDeleteButton)
		cmdRAdd.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(ELSAddButton)
		
		
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGridDPrint.Columns.Caption. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		TDBGridDPrint.Columns(3).Caption = MMessage.FindMessage(67, CShort(ELabel.EColPRSupport))
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGridDPrint.Columns.Caption. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		TDBGridDPrint.Columns(2).Caption = MMessage.FindMessage(67, CShort(ELabel.EColPREmet))
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGridDPrint.Columns.Caption. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		TDBGridDPrint.Columns(0).Caption = MMessage.FindMessage(67, CShort(ELabel.EColPRCode))
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGridDPrint.Columns.Caption. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		TDBGridDPrint.Columns(1).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EMNLNCompany)
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGridDPrint.Columns.Caption. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		TDBGridDPrint.Columns(4).Caption = MMessage.FindMessage(67, CShort(ELabel.EColPRLabel))
		
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGridCPrint.Columns.Caption. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		TDBGridCPrint.Columns(3).Caption = MMessage.FindMessage(67, CShort(ELabel.EColPRSupport))
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGridCPrint.Columns.Caption. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		TDBGridCPrint.Columns(2).Caption = MMessage.FindMessage(67, CShort(ELabel.EColPREmet))
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGridCPrint.Columns.Caption. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		TDBGridCPrint.Columns(0).Caption = MMessage.FindMessage(67, CShort(ELabel.EColPRCode))
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGridCPrint.Columns.Caption. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		TDBGridCPrint.Columns(1).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EMNLNCompany)
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGridCPrint.Columns.Caption. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		TDBGridCPrint.Columns(4).Caption = MMessage.FindMessage(67, CShort(ELabel.EColPRLabel))
		
		SSTab1.TabPages(0).Text = MMessage.FindMessage(67, CShort(ELabel.EtabSale))
		SSTab1.TabPages(1).Text = MMessage.FindMessage(67, CShort(ELabel.EtabCancel))
		lblDSupport.Text = MMessage.FindMessage(67, CShort(ELabel.ELlblSupport))
		cmdDDelete.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(ELSDeleteButton)
		cmdDAdd.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(ELSAddButton)
		lblCSupport.Text = MMessage.FindMessage(67, CShort(ELabel.ELlblSupport))
		cmdCAdd.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(ELSAddButton)
		cmdCDelete.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(ELSDeleteButton)
		
		If Receipt Then
			'UPGRADE_WARNING: Could not resolve the default property of object MMessage.FindMessage(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Me.Text = MMessage.FindMessage(67, CShort(ELabel.ETitleRec))
			'UPGRADE_WARNING: Could not resolve the default property of object MMessage.FindMessage(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			lblRPrintingFormatTicket.Text = MMessage.FindMessage(67, CShort(ELabel.ELlblPrintingFormatrec))
		Else
			'UPGRADE_WARNING: Could not resolve the default property of object MMessage.FindMessage(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Me.Text = MMessage.FindMessage(67, CShort(ELabel.ETitleDup))
			'UPGRADE_WARNING: Could not resolve the default property of object MMessage.FindMessage(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			lblDPrintingFormatTicket.Text = MMessage.FindMessage(67, CShort(ELabel.ELlblPrintingFormatDup))
			'UPGRADE_WARNING: Could not resolve the default property of object MMessage.FindMessage(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			lblCPrintingFormatTicket.Text = MMessage.FindMessage(67, CShort(ELabel.ELlblCPrintingFormatDup))
		End If
		
		If Not AllowUpd Then
			Me.Text = Me.Text & " " & UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EMNLReadOnly)
		End If
		
		'UPGRADE_WARNING: Could not resolve the default property of object MMessage.FindMessage(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		lblRPrintingFormat.Text = MMessage.FindMessage(67, CShort(ELabel.ELlblPrintingFormat))
		'UPGRADE_WARNING: Could not resolve the default property of object MMessage.FindMessage(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		lblDPrintingFormat.Text = MMessage.FindMessage(67, CShort(ELabel.ELlblPrintingFormat))
		'UPGRADE_WARNING: Could not resolve the default property of object MMessage.FindMessage(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		lblCPrintingFormat.Text = MMessage.FindMessage(67, CShort(ELabel.ElblCancelFormat))
		
		
		cmdOk.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EMNLValid)
		cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EMNLCancelButton)
		cmdHelp.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EMNLHelpButton)
		
	End Sub
	
	''' <summary>
	''' Skips the first space-separated word of the label. It takes the next word as emet, the word
	''' after as Supp, and the trimmed rest as Label. Example: "A B C long text" gives emet "B",
	''' Supp "C", Label "long text". Each of the first three words must be followed by a space;
	''' otherwise InStr returns 0 and Left is asked for -1 characters. An empty label leaves all
	''' three outputs unchanged.
	''' </summary>
	Private Sub makeLstPrint(ByVal lstBox As System.Windows.Forms.ListBox, ByVal It As GBasic.GItem, ByRef Supp As String, ByRef emet As String, ByRef Label As String)
		
		Dim strInfo As String
		Dim strSupp As String
		Dim Ind As Integer
		
		
		strInfo = It.Label
		
		If strInfo <> "" Then
			'The Juste information into the string label
			Ind = InStr(strInfo, " ")
			strSupp = Mid(strInfo, Ind + 1)
			strSupp = Trim(strSupp)
			
			'Retrieve the Emetteur Code:
			Ind = InStr(strSupp, " ")
			'UPGRADE_WARNING: Couldn't resolve default property of object emet. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			emet = Strings.Left(strSupp, Ind - 1)
			
			'The Emetteur Code is removed from the string
			strSupp = Mid(strSupp, Ind + 1)
			strSupp = Trim(strSupp)
			
			
			'Retrieve the Support Code into the string label
			Ind = InStr(strSupp, " ")
			'UPGRADE_WARNING: Couldn't resolve default property of object Supp. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Supp = Strings.Left(strSupp, Ind - 1)
			
			'The Support code is Removed from the string
			Label = Mid(strSupp, Ind + 1)
			Label = Trim(Label)
		End If
		
	End Sub
	
	Private Sub GcmbCSupport_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbCSupport.Change
		
		Modify = True
	End Sub
	
	Private Sub LoadGridC(ByVal TDBGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal XArray As GUI.GXArray, ByVal cmdDeletePrint As System.Windows.Forms.Button)
		
		Dim qdf As String
		
		qdf = "SELECT PF.Support_Code AS SCode,PT.Label AS PTLabel,PF.Code AS PFCode,PF.CompanyCode,PF.Label AS PFLabel"
		qdf = qdf & " FROM Duplicate AS R, PrintingFormat AS PF, PrinterType AS PT"
		qdf = qdf & " WHERE R.Company_Code " & UI.Company.Code.VBtoSQLEgal
		qdf = qdf & " AND R.PrintingFormat_CompanyCode=PF.CompanyCode"
		qdf = qdf & " AND R.PrintingFormat_Code=PF.Code"
		qdf = qdf & " AND PF.PrinterType_Code=PT.Code"
		' PFType 2 keeps these rows apart from the PFType 1 rows that LoadGridD reads from the
		' same Duplicate table.
		qdf = qdf & " AND R.PFType=" & 2
		qdf = qdf & " ORDER BY PT.Label,PF.Code"
		
		BasicLoadGrid(qdf, TDBGrid, XArray, cmdDeletePrint, nbrC)
		
	End Sub
	
	Private Sub LoadGridR(ByVal TDBGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal XArray As GUI.GXArray, ByVal cmdDeletePrint As System.Windows.Forms.Button)
		
		Dim qdf As String
		
		qdf = "SELECT PF.Support_Code AS SCode,PT.Label AS PTLabel,PF.Code AS PFCode,PF.CompanyCode,PF.Label AS PFLabel"
		qdf = qdf & " FROM Receipt AS R, PrintingFormat AS PF, PrinterType AS PT"
		qdf = qdf & " WHERE R.Company_Code " & UI.Company.Code.VBtoSQLEgal
		qdf = qdf & " AND R.PrintingFormat_CompanyCode=PF.CompanyCode"
		qdf = qdf & " AND R.PrintingFormat_Code=PF.Code"
		qdf = qdf & " AND PF.PrinterType_Code=PT.Code"
		' Rows load in printer type, then format code order. Rows added at the end of the grid
		' take this order only at the next load.
		qdf = qdf & " ORDER BY PT.Label,PF.Code"
		
		BasicLoadGrid(qdf, TDBGrid, XArray, cmdDeletePrint, nbrR)
		
	End Sub
	
	Private Sub LoadGridD(ByVal TDBGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal XArray As GUI.GXArray, ByVal cmdDeletePrint As System.Windows.Forms.Button)
		
		Dim qdf As String
		
		qdf = "SELECT PF.Support_Code AS SCode,PT.Label AS PTLabel,PF.Code AS PFCode,PF.CompanyCode,PF.Label AS PFLabel"
		qdf = qdf & " FROM Duplicate AS R, PrintingFormat AS PF, PrinterType AS PT"
		qdf = qdf & " WHERE R.Company_Code " & UI.Company.Code.VBtoSQLEgal
		qdf = qdf & " AND R.PrintingFormat_CompanyCode=PF.CompanyCode"
		qdf = qdf & " AND R.PrintingFormat_Code=PF.Code"
		qdf = qdf & " AND PF.PrinterType_Code=PT.Code"
		qdf = qdf & " AND R.PFType=" & 1
		qdf = qdf & " ORDER BY PT.Label,PF.Code"
		
		BasicLoadGrid(qdf, TDBGrid, XArray, cmdDeletePrint, nbrD)
		
	End Sub
	
	''' <summary>
	''' nbr is ByRef Long while the callers pass Integer fields. VB copies the value back into the
	''' field on return, so nbrR, nbrD or nbrC holds the row count afterwards.
	''' </summary>
	Private Sub BasicLoadGrid(ByVal req As String, ByVal TDBGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal XArray As GUI.GXArray, ByVal cmdDeletePrint As System.Windows.Forms.Button, ByRef nbr As Long)
		
		Dim PRODatas As GBasic.GMDBResultSet
		Dim DateInfo As New GBasic.GBDate
		Dim CellValue As String
		Dim CurrentRow As Integer
		
		
		UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(req, PRODatas, nbr)
		
		' Rows 0 to nbr-1 by columns 0 to 4, in the CPRCODE to CPRLABEL layout. When the query
		' returns nothing, nbr is 0 and the upper row bound passed is -1.
		XArray.Redim(0, CInt(nbr - 1), 0, 4)
		For CurrentRow = XArray.LowerBound(1) To XArray.UpperBound(1)
			
			
			CellValue = PRODatas.rdoColumns("PFCode").Value
			XArray.Value(CurrentRow, 0) = Trim(CellValue)
			
			CellValue = PRODatas.rdoColumns("CompanyCode").Value
			XArray.Value(CurrentRow, 1) = Trim(CellValue)
			
			CellValue = PRODatas.rdoColumns("PFLabel").Value
			XArray.Value(CurrentRow, 4) = Trim(CellValue)
			
			CellValue = PRODatas.rdoColumns("PTLabel").Value
			XArray.Value(CurrentRow, 2) = Trim(CellValue)
			
			' A null support, or the undefined support code, shows MSupportLabel in column 3
			' instead of a code. Saving reads only columns 0 and 1, so this text never reaches the
			' database.
			If IsDBNull(PRODatas.rdoColumns("SCode").Value) OrElse PRODatas.rdoColumns("SCode").Value = UpgradeSupport.GDataGDGlobal_definst.GD.UndefinedSupport.Value Then
				CellValue = MSupportLabel
			Else
				CellValue = PRODatas.rdoColumns("SCode").Value
			End If
			XArray.Value(CurrentRow, 3) = Trim(CellValue)
			
			
			'UPGRADE_WARNING: Couldn't resolve default property of object PRODatas.MoveNext(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			PRODatas.MoveNext()
		Next 
		
		'UPGRADE_WARNING: Couldn't resolve default property of object PRODatas.Close(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		If Not PRODatas Is Nothing Then PRODatas.Close()
		
		XArray.BindToGrid(TDBGrid)
		
		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGrid.Splits(0). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		TDBGrid.Splits(0).DisplayColumns(3).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey 'Remplissage des cellules en grisÃ©
		TDBGrid.Splits(0).DisplayColumns(2).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey 'Remplissage des cellules en grisÃ©
		TDBGrid.Splits(0).DisplayColumns(0).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey 'Remplissage des cellules en grisÃ©
		TDBGrid.Splits(0).DisplayColumns(1).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey 'Remplissage des cellules en grisÃ©
		' The company column is shown only when UI.Company.IsOtherConfigSuppliers is True.
		TDBGrid.Splits(0).DisplayColumns(1).Visible = UI.Company.IsOtherConfigSuppliers
		TDBGrid.Splits(0).DisplayColumns(4).Style.BackColor = UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey 'Remplissage des cellules en grisÃ©
		' An empty grid has nothing to delete.
		If nbr = 0 Then cmdDeletePrint.Enabled = False
		
	End Sub
	
	Private Sub LoadLstRPrint()
		Dim request As String
		Dim il As GBasic.GItemList
		Dim item As GBasic.GItem
		il = New GBasic.GItemList(True, True) 'sorted and with the code info selected for the suffix
		
		
		lstRPrint.Items.Clear()
		
		request = "SELECT PrintingFormat.Code as PFCode, PrintingFormat.CompanyCode as PFCompanyCode, PrinterType.Label as PTLabel,"
		request = request & " PrintingFormat.Support_Code as PFSupportCode, PrintingFormat.Label as PFLabel"
		request = request & " FROM PrintingFormat, PrinterType"
		request = request & " WHERE PrintingFormat.CompanyCode " & UI.Company.ConfigCodeToSQLEgal(True)
		request = request & " AND PrintingFormat.PrinterType_Code=PrinterType.Code"
		request = request & " ORDER BY PrinterType.Label,PrintingFormat.Code,"
		request = request & "PrintingFormat.Label"
		'UPGRADE_WARNING: Couldn't resolve default property of object il(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		il = GData.GPrintingFormat.MakeItemList(False, UI.Company.IsOtherConfigSuppliers, request, "PFCode", "PFCompanyCode", "PTLabel", "PFSupportCode", "PFLabel")
		
		
		For Each item In il
			' Formats whose code and company already sit in a grid row are left out of the list.
			If Not FindInGrid(item, XR.NumberOfRows, XR) Then
				lstRPrint.Items.Add(item)
			End If
		Next item
	End Sub
	
	
	Private Sub LoadLstDPrint()
		Dim request As String
		Dim il As GBasic.GItemList
		Dim item As GBasic.GItem
		il = New GBasic.GItemList(True, True) 'sorted and with the code info selected for the suffix
		
		lstDPrint.Items.Clear()
		
		request = "SELECT PrintingFormat.Code as PFCode, PrintingFormat.CompanyCode as PFCompanyCode, PrinterType.Label as PTLabel,"
		request = request & " PrintingFormat.Support_Code as PFSupportCode, PrintingFormat.Label AS PFLabel"
		request = request & " FROM PrintingFormat, PrinterType"
		request = request & " WHERE PrintingFormat.CompanyCode " & UI.Company.ConfigCodeToSQLEgal(True)
		request = request & " AND PrintingFormat.PrinterType_Code=PrinterType.Code"
		request = request & " ORDER BY PrinterType.Label,PrintingFormat.Code,"
		request = request & "PrintingFormat.Label"
		
		'UPGRADE_WARNING: Couldn't resolve default property of object il(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		il = GData.GPrintingFormat.MakeItemList(False, UI.Company.IsOtherConfigSuppliers, request, "PFCode", "PFCompanyCode", "PTLabel", "PFSupportCode", "PFLabel")
		
		
		For Each item In il
			If Not FindInGrid(item, XD.NumberOfRows, XD) Then
				lstDPrint.Items.Add(item)
			End If
		Next item
	End Sub
	
	Private Sub LoadLstCPrint()
		Dim request As String
		Dim il As GBasic.GItemList
		Dim item As GBasic.GItem
		il = New GBasic.GItemList(True, True) 'sorted and with the code info selected for the suffix
		
		lstCPrint.Items.Clear()
		
		request = "SELECT PrintingFormat.Code as PFCode, PrintingFormat.CompanyCode as PFCompanyCode, PrinterType.Label as PTLabel, "
		request = request & " PrintingFormat.Support_Code as PFSupportCode, PrintingFormat.Label AS PFLabel"
		request = request & " FROM PrintingFormat, PrinterType"
		request = request & " WHERE PrintingFormat.CompanyCode " & UI.Company.ConfigCodeToSQLEgal(True)
		request = request & " AND PrintingFormat.PrinterType_Code=PrinterType.Code"
		request = request & " ORDER BY PrinterType.Label,PrintingFormat.Code,"
		request = request & "PrintingFormat.Label"
		
		
		'UPGRADE_WARNING: Couldn't resolve default property of object il(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		il = GData.GPrintingFormat.MakeItemList(False, UI.Company.IsOtherConfigSuppliers, request, "PFCode", "PFCompanyCode", "PTLabel", "PFSupportCode", "PFLabel")
		
		
		For Each item In il
			If Not FindInGrid(item, XC.NumberOfRows, XC) Then
				lstCPrint.Items.Add(item)
			End If
		Next item
	End Sub
	
	Private Function FindInGrid(ByVal it As GBasic.GItem, ByVal CurrentNBR As Integer, ByVal Arr As GUI.GXArray) As Boolean
		Dim i As Short
		
		For i = 0 To CurrentNBR - 1
			'UPGRADE_WARNING: Couldn't resolve default property of object Arr().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Arr.Value(i, 0) = it.Code AndAlso Arr.Value(i, 1) = it.Suffix Then
				FindInGrid = True
				Exit Function
			End If
		Next 
		FindInGrid = False
	End Function
	
	Private Sub cmdRAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRAdd.Click
		AddPrint(cmdRAdd, cmdRDelete, lstRPrint, TDBGridRPrint, XR, nbrR)
	End Sub
	
	
	Private Sub lstRPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstRPrint.SelectedIndexChanged
		cmdRAdd.Enabled = lstRPrint.SelectedIndex <> -1
	End Sub
	
	Private Sub cmdRDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRDelete.Click
		DeletePrint(TDBGridRPrint, lstRPrint, XR, cmdRDelete, nbrR)
	End Sub
	
	Private Sub lstRPrint_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstRPrint.DoubleClick
		If cmdRAdd.Enabled Then cmdRAdd.PerformClick()
	End Sub
	
	Private Sub cmdDAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDAdd.Click
		AddPrint(cmdDAdd, cmdDDelete, lstDPrint, TDBGridDPrint, XD, nbrD)
	End Sub
	
	Private Sub lstDPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstDPrint.Click
		cmdDAdd.Enabled = lstDPrint.SelectedIndex <> -1
	End Sub
	
	Private Sub cmdDDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDDelete.Click
		DeletePrint(TDBGridDPrint, lstDPrint, XD, cmdDDelete, nbrD)
	End Sub
	
	Private Sub lstDPrint_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstDPrint.DoubleClick
		If cmdDAdd.Enabled Then cmdDAdd.PerformClick()
	End Sub
	
	Private Sub cmdCAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCAdd.Click
		AddPrint(cmdCAdd, cmdCDelete, lstCPrint, TDBGridCPrint, XC, nbrC)
	End Sub
	
	Private Sub lstCPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCPrint.Click
		cmdCAdd.Enabled = lstCPrint.SelectedIndex <> -1
	End Sub
	
	Private Sub cmdCDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCDelete.Click
		DeletePrint(TDBGridCPrint, lstCPrint, XC, cmdCDelete, nbrC)
	End Sub
	
	Private Sub lstCPrint_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCPrint.DoubleClick
		If cmdCAdd.Enabled Then cmdCAdd.PerformClick()
	End Sub
End Class

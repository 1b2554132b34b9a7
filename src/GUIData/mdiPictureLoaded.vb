' An MDI child form that creates a new picture record, or edits the label of one found by company
' code, printer type and code, and saves it through a GData.GPictureLoaded object. The caller sets
' Create, or the three key fields, before the form loads. Load fills the printer combo, fetches
' and shows the record, then clears Modify. Each change handler sets Modify and calls
' UpdateContext, which enables OK. OK saves the record, and Closing asks before discarding edits,
' leaves the main form's MDIs collection and may reopen the list form.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports GUI.GErrorMessage
Imports TorvoZo.Resources

Friend Class mdiPictureLoaded
	
	''' <summary>
	''' With PictureLoadedCompanyCode and printercode, this is the lookup key Load uses when Create
	''' is False, so it must be set before the form loads.
	''' </summary>
	Public PictureLoadedCode As New GBasic.GBString
	Public PictureLoadedCompanyCode As New GBasic.GBString
	Private PictureLoaded As New GData.GPictureLoaded
	''' <summary>
	''' Printer type of the record to edit; Load also uses it to preselect the printer combo.
	''' </summary>
	Public printercode As Byte
	''' <summary>
	''' Read by Load, LoadIcon, LoadMessage, Activated and Closing, so it must be set before the
	''' form is shown.
	''' </summary>
	Public Create As Boolean
	Private Modify As Boolean
	''' <summary>
	''' Key under which this form sits in the main form's MDIs collection; Closing removes that
	''' entry.
	''' </summary>
	Private MDIKey As String
	Private StatusMessage As String
	''' <summary>
	''' Cashier permission read in Load; it gates the OK button, the read-only caption suffix and
	''' the close prompt.
	''' </summary>
	Private AllowUpd As Boolean
	
	Private Enum ELabel
		ELCaptionNew = 0
		ELCaption = 1
		ELStatus = 2
		ELIdentify = 3
		ELPrinter = 5
		ETTTIdentify = 9
		ETTTCode = 10
		ETTTPrinter = 11
		ETTTLabel = 12
		ETTTOK = 13
		ETTTCancel = 14
	End Enum
	
	
	''' <summary>
	''' The main form must be the parent and registered before Form_Initialize_Renamed adds this
	''' form to its MDIs collection.
	''' </summary>
	Public Sub New()
		
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		MDIParent =  GGlobal.mdiMainForm
		GGlobal.mdiMainForm.Show()
		Form_Initialize_Renamed()
		
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		Close()
		
	End Sub
	
	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIData_LoadedPicture.htm")
	End Sub
	
	''' <summary>
	''' Nothing is written unless a field changed; InsertDate is set only for new records, while
	''' UpdateDate is set on every save.
	''' </summary>
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim DError As New GUI.GErrorMessage
		Dim UpdOK As Boolean
		
		UpdOK = True
		
		If Modify Then
			
			PictureLoaded.CompanyCode.Value = GGlobal.UI.Company.Code.Value
			PictureLoaded.Code.Value = mskCode.Text
			' UpdateContext keeps OK disabled while BoundText is blank, so this conversion only
			' sees a selected code.
			PictureLoaded.PrinterType_Code = CShort(GComboPrinter.BoundText)
			PictureLoaded.Label.Value = mskLabel.Text
			PictureLoaded.UpdateDate.Value = VB.Now
			
			If Create Then
				PictureLoaded.InsertDate.Value = VB.Now
				UpdOK = PictureLoaded.AddNew(True)
			Else
				UpdOK = PictureLoaded.Update(True)
			End If
			
		End If
		
		' Modify is cleared before Close so the Closing handler does not ask to discard changes.
		' On failure the data error is shown and the form stays open.
		If UpdOK Then
			Modify = False
			Close()
		Else
			Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True)
		End If
	End Sub
	
	Private Sub mdiPictureLoaded_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		On Error Resume Next
		' In edit mode the code box is hidden, so focus goes to the label; errors from Focus are
		' ignored.
		If Create Then
			mskCode.Focus()
		Else
			mskLabel.Focus()
		End If
	End Sub
	
	Private Sub Form_Initialize_Renamed()
		
		' Str puts a leading space before positive numbers (7 gives " 7"), which Trim removes; the
		' counter is then advanced so the next form gets a different key.
		MDIKey = VB.Trim(Str(GGlobal.mdiMainForm.MDIKey))
		GGlobal.mdiMainForm.MDIs.Add(Me, MDIKey)
		GGlobal.mdiMainForm.MDIKey = GGlobal.mdiMainForm.MDIKey + 1
		
	End Sub
	
	Private Sub mdiPictureLoaded_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim Sql As String
		AllowUpd = GGlobal.UI.Cashier.Allow("SGDPictureLoadedUpd")
		
		GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		GGlobal.mdiMainForm.CenterMDI(Me)
		
		Sql = "Select Code, Label "
		Sql = Sql & " from PrinterType "
		' Printer types with Code 0 are left out of the combo.
		Sql = Sql & " where Code<>0 "
		
		GComboPrinter.DSN = UpgradeSupport.GDataGDGlobal_definst.GD.DSN
		GComboPrinter.SQL = Sql
		GComboPrinter.BoundColumn = "Code"
		GComboPrinter.ListField = "Label"
		
		' Editing an existing record shows code and printer as plain labels, so only the label can
		' be changed.
		If Not Create Then
			lblCodeValue.BackColor = System.Drawing.SystemColors.Control
			lblCodeValue.Visible = True
			mskCode.Visible = False
			
			lblPrinterTypeValue.BackColor = System.Drawing.SystemColors.Control
			lblPrinterTypeValue.Visible = True
			GComboPrinter.Visible = False
			
			Dim t As GDevice.GPrinterType
			t = GDevice.GPrinterType.GetKnownPrinterType(CType(printercode, GDevice.GDeclaration.EPrinterType))
			' If printercode maps to no known printer type, the combo stays unset and the printer
			' label stays empty.
			If Not t Is Nothing Then
				GComboPrinter.BoundText = CStr(t.Code)
				lblPrinterTypeValue.Text = GComboPrinter.defText
			End If
			
			Dim Found As Boolean
			Found = UpgradeSupport.GDataGDGlobal_definst.GD.FindPictureLoaded(PictureLoadedCompanyCode, printercode, PictureLoadedCode, PictureLoaded)
			
			' If no record is found, the fields stay empty and PictureLoaded keeps its initial
			' values.
			If Found Then
				
				lblCodeValue.Text = PictureLoaded.Code.Value
				mskCode.Text = PictureLoaded.Code.Value
				
				mskLabel.Text = PictureLoaded.Label.Value
				
			End If
			
			' A record owned by another company is shown read-only with its company code;
			' UpdateContext also keeps OK disabled for it.
			If Found And GGlobal.UI.Company.Code.Value <> PictureLoaded.CompanyCode.Value Then
				mskLabel.GEnabled = False
				
				lblCompanyCode.Visible = True
				lblCompanyCodeValue.Visible = True
				lblCompanyCodeValue.Text = PictureLoaded.CompanyCode.Value
			Else
				lblCompanyCode.Visible = False
				lblCompanyCodeValue.Visible = False
			End If
			
		Else
			lblCodeValue.Visible = False
			mskCode.Visible = True
			
			lblPrinterTypeValue.Visible = False
			GComboPrinter.Visible = True
			
			lblCompanyCode.Visible = False
			lblCompanyCodeValue.Visible = False
		End If
		
		LoadIcon()
		LoadMessage()
		UpdateContext()
		
		' Cleared after the controls are filled, so only changes made after loading count as
		' edits.
		Modify = False
		
		WindowState = System.Windows.Forms.FormWindowState.Maximized
		
		GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	Private Sub mdiPictureLoaded_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		Dim DMessage As New GUI.GMessageBox
		
		' Only edits to an existing record, with update rights, prompt; answering No cancels the
		' close.
		If Modify And Not Create And AllowUpd Then
			
			If DMessage.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
				e.Cancel = True
				Exit Sub
			End If
			
		End If
		
		On Error Resume Next
		GComboPrinter.GConnectClose()
		On Error GoTo 0
		
		If GGlobal.mdiMainForm.MDIs.Contains(MDIKey) Then GGlobal.mdiMainForm.MDIs.Remove(MDIKey)
		
		' When the list should be returned to and the main form reports no open form of this type,
		' this form hides and the list form is shown.
		If GGlobal.UI.ReturnList Then
			If Not GGlobal.mdiMainForm.IsOpen(Me.GetType) Then
				Me.Hide()
				
				GGlobal.ShowFormList(GetType(frmPictureLoadedList))
			End If
		End If
	End Sub
	
	Private Sub LoadIcon()

		If Create Then
			Me.Icon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.Picture-New")
			Me.picPL.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Picture-New", 32, 32)
		Else
			Me.Icon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Picture")
			Me.picPL.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Picture", 32, 32)
		End If

	End Sub
	
	Private Sub LoadMessage()
		
		If Create Then
			Text = GGlobal.MMessage.FindMessage(174, 0)
		Else
			' Runs after Load has fetched the record, so the edit caption can append its code.
			Text = GGlobal.MMessage.FindMessage(174, 1) & " " & PictureLoaded.Code.Value
		End If
		
		If Not AllowUpd Then
			Text = Text & " " & UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
		End If
		
		fraId.Text = GGlobal.MMessage.FindMessage(174, 3)
		lblPrinter.Text = GGlobal.MMessage.FindMessage(174, 5)
		
		lblCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
		lblCompanyCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCompanyCode)
		lblLabel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
		
		cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
		cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
		
		StatusMessage = GGlobal.MMessage.FindMessage(174, 2)
		
	End Sub
	
	''' <summary>
	''' OK is enabled only with update rights and non-blank code, label and printer. And does not
	''' short-circuit, so IsFieldValid runs for every field even after one fails.
	''' </summary>
	Private Sub UpdateContext()
		
		
		Dim UpdateOK As Boolean
		
		UpdateOK = AllowUpd
		
		UpdateOK = UpdateOK And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode)
		UpdateOK = UpdateOK And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)
		UpdateOK = UpdateOK And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(GComboPrinter.BoundText) <> "", lblPrinter)
		
		' Skipped for new records, whose CompanyCode is only filled in by cmdOk_Click.
		If Not Create And GGlobal.UI.Company.Code.Value <> PictureLoaded.CompanyCode.Value Then
			UpdateOK = False
		End If
		
		cmdOK.Enabled = UpdateOK
		
	End Sub
	
	Private Sub GComboPrinter_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboPrinter.Change
		' Each edit marks the form modified and rechecks whether OK may be enabled; the two
		' handlers below do the same.
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
		Modify = True
		UpdateContext()
	End Sub
End Class

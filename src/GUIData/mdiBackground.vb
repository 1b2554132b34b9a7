''' <summary>
''' MDI child form that creates a new background record or edits an existing one, keyed by company,
''' printer type and code. The caller sets Create and, for editing, printercode, BackGroundCode and
''' BackGroundCompanyCode before the form loads, since Load reads them. Load uses those keys to
''' fetch the record into Background and fills the printer combo. Each field change sets Modify and
''' calls UpdateContext to decide whether OK is enabled. OK copies the fields back and calls AddNew
''' or Update. Closing can ask for confirmation, removes the form from the main form's MDI
''' collection and may reopen the list.
''' </summary>
Friend Class mdiBackground
	Inherits System.Windows.Forms.Form

       ''' <summary>
       ''' Lookup keys passed to GD.FindBackground in edit mode; they are not read when Create is
       ''' True.
       ''' </summary>
       Public BackGroundCode As GBasic.GBString = New GBasic.GBString
       Public BackGroundCompanyCode As GBasic.GBString = New GBasic.GBString
       ''' <summary>
       ''' Holds the fetched record in edit mode and the values written by OK; its CompanyCode also
       ''' decides whether the record belongs to the current company.
       ''' </summary>
       Private Background As GData.GBackground = New GData.GBackground

#Region " Private Variable declaration "

	''' <summary>
	''' Key under which this form is registered in mdiMainForm.MDIs, and removed again on close.
	''' </summary>
	Private MDIKey As String
	''' <summary>
	''' Used both to select the printer entry shown and as a lookup key for the record.
	''' </summary>
	Public printercode As Byte
	''' <summary>
	''' Must be set before Load, because it decides control visibility, icon, caption and whether OK
	''' inserts or updates.
	''' </summary>
	Public Create As Boolean
	''' <summary>
	''' Set by every Change handler; Load clears it at the end, after filling the fields, so those
	''' fills do not count as edits.
	''' </summary>
	Private Modify As Boolean
	Private StatusMessage As String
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

#End Region

	Public Sub New()

		MyBase.New()
		InitializeComponent()
		' The parent is assigned before the form registers itself in the main form's collection.
		MDIParent = GGlobal.mdiMainForm
		GGlobal.mdiMainForm.Show()
		Form_Initialize_Renamed()

	End Sub

#Region " Form Event Processing "

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub

	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIData_Background.htm")
	End Sub

	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
           Dim M2DError As GUI.GErrorMessage = New GUI.GErrorMessage

           Dim Succeeded As Boolean = True

           ' With no change, nothing is written, Succeeded stays True, and the form just closes.
           If Modify = True Then
               Background.CompanyCode.Value = GGlobal.UI.Company.Code.Value
               Background.Code.Value = Me.mskCode.Text
               Background.PrinterType_Code = CType(Me.GComboPrinter.BoundText, GDevice.GDeclaration.EPrinterType)
               Background.Label.Value = Me.mskLabel.Text
               Background.UpdateDate.Value = Now
               ' Only a new record gets an InsertDate; an existing one keeps its own and only has
               ' UpdateDate refreshed.
               If Create Then
                   Background.InsertDate.Value = Now
                   Succeeded = Background.AddNew(True)
               Else
                   Succeeded = Background.Update(True)
               End If
           End If

           If Succeeded Then
               ' Modify is cleared before Close so that the Closing handler does not ask for
               ' confirmation after a successful save.
               Modify = False
               Me.Close()
           Else
               ' On failure the form stays open with the user's input intact.
               GUI.GErrorMessage.Display(GD.Error, True)
           End If

	End Sub

	Private Sub mdiBackground_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' In edit mode the code is shown as a read-only label, so focus goes to the label text box
		' instead.
		On Error Resume Next

		If Create = True Then
			Me.mskCode.Focus()
		Else
			Me.mskLabel.Focus()
		End If
	End Sub

	Private Sub Form_Initialize_Renamed()
		'Initialisation Key for MDIChild Collection
           MDIKey = Trim(Str(GGlobal.mdiMainForm.MDIKey))
           GGlobal.mdiMainForm.MDIs.Add(Me, MDIKey)
           GGlobal.mdiMainForm.MDIKey = GGlobal.mdiMainForm.MDIKey + 1
	End Sub

	Private Sub mdiBackground_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
           Dim DBQuery As String
		' The permission result feeds UpdateContext, the read-only caption suffix and the close
		' prompt.
		AllowUpd = GGlobal.UI.Cashier.Allow("SGDBackgroundUpd")

		GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor

           'On center l'écran pas le tout.
           GGlobal.mdiMainForm.CenterMDI(Me)

           'Remplissage de la Combo
           DBQuery = "SELECT Code, Label "
           DBQuery = DBQuery & " FROM PrinterType "
           ' Printer type code 0 is left out of the choices.
           DBQuery = DBQuery & " WHERE Code<>0 "
           Me.GComboPrinter.DSN = GD.DSN
           Me.GComboPrinter.SQL = DBQuery
           Me.GComboPrinter.BoundColumn = "Code"
           Me.GComboPrinter.ListField = "Label"

           ' Load general screen information
           If Create = False Then

               ' In edit mode the code and printer type are shown as labels in place of the
               ' editors, so neither key can be changed.
               lblCodeValue.BackColor = System.Drawing.SystemColors.Control
               lblCodeValue.Visible = True
               Me.mskCode.Visible = False
               lblPrinterTypeValue.BackColor = System.Drawing.SystemColors.Control
               lblPrinterTypeValue.Visible = True
               Me.GComboPrinter.Visible = False

               Dim enumprinter As GDevice.GPrinterType
               enumprinter = GDevice.GPrinterType.GetKnownPrinterType(printercode)
               If Not enumprinter Is Nothing Then
                   ' Setting BoundText both lets defText supply the label text and leaves
                   ' UpdateContext a non-empty printer value.
                   Me.GComboPrinter.BoundText = enumprinter.Code
                   lblPrinterTypeValue.Text = Me.GComboPrinter.defText
               End If

               Dim Found As Boolean
               Found = GD.FindBackground(BackGroundCompanyCode, printercode, BackGroundCode, Background)
               If Found Then
                   Me.lblCodeValue.Text = Background.Code.Value
                   Me.mskCode.Text = Background.Code.Value
                   Me.mskLabel.Text = Background.Label.Value
               End If

               ' A record owned by another company is shown read-only with its company code, and
               ' UpdateContext also keeps OK disabled for it.
               If Found And GGlobal.UI.Company.Code.Value <> Background.CompanyCode.Value Then
                   Me.mskLabel.GEnabled = False
                   Me.lblCompanyCode.Visible = True
                   Me.lblCompanyCodeValue.Visible = True
                   Me.lblCompanyCodeValue.Text = Background.CompanyCode.Value
               Else
                   Me.lblCompanyCode.Visible = False
                   Me.lblCompanyCodeValue.Visible = False
               End If
           Else
               Me.lblCodeValue.Visible = False
               Me.mskCode.Visible = True
               lblPrinterTypeValue.Visible = False
               Me.GComboPrinter.Visible = True
               Me.lblCompanyCode.Visible = False
               Me.lblCompanyCodeValue.Visible = False
           End If

		' Define graphic display
		LoadIcon()

           ' Load Translated Caption
		LoadMessage()

		'Update Control Enabled
		UpdateContext()

		'No Modification done yet
		Modify = False

		Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
		GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default

	End Sub

	Private Sub mdiBackground_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		Dim M2DMsgBox As GUI.GMessageBox = New GUI.GMessageBox

		' The prompt appears only for unsaved edits to an existing record when updates are
		' allowed; answering No cancels the close.
		If Modify = True And Create = False And AllowUpd = True Then
			If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.No Then
				e.Cancel = True
				Exit Sub
			End If
		End If

		On Error Resume Next

		' Only in create mode is the combo's connection closed here, and any error from it is
		' ignored.
		If Create = True Then
			GComboPrinter.GConnectClose()
		End If

		On Error GoTo 0

           ' The Contains check avoids failing if the key is already gone.
           If GGlobal.mdiMainForm.MDIs.Contains(MDIKey) Then
               GGlobal.mdiMainForm.MDIs.Remove(MDIKey)
           End If

		' When the user came from the list and no other form of this type remains open, the list
		' is shown again.
		If GGlobal.UI.ReturnList = True Then
               If Not (GGlobal.mdiMainForm.IsOpen(Me.GetType())) Then
                   Me.Hide()
                   GGlobal.ShowFormList(GetType(frmBackgroundList))
               End If
		End If
	End Sub

#End Region

#Region " Form Specific Functions "

	Private Sub LoadIcon()
		If Create = True Then
			Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.Background-New")
               Me.picBG.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Background-New", 32, 32)
		Else
			Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Background")
               Me.picBG.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Background", 32, 32)
		End If
	End Sub

	Private Sub LoadMessage()
		'Load Translated Caption
		If Create = False Then
               ' Message group 21 supplies the captions; in edit mode the record code is appended
               ' to the caption.
               Me.Text = GGlobal.MMessage.FindMessage(21, 1) & " " & Background.Code.Value
		Else
               Me.Text = GGlobal.MMessage.FindMessage(21, 0)
		End If

		If AllowUpd = False Then
			Me.Text = Me.Text & " " & GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
		End If

           Me.fraId.Text = GGlobal.MMessage.FindMessage(21, 3) ' Identify
		Me.lblCode.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
		Me.lblCompanyCode.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCompanyCode)
           Me.lblPrinter.Text = GGlobal.MMessage.FindMessage(21, 5) ' Printer

		Me.lblLabel.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)

		Me.cmdOK.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
		Me.cmdCancel.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)

           ' Load Status Bar message
           StatusMessage = GGlobal.MMessage.FindMessage(21, 2)
	End Sub

	''' <summary>
	''' OK is enabled only when updates are permitted, code, label and printer are all non-blank,
	''' and an edited record belongs to the current company. And does not short-circuit, so
	''' IsFieldValid runs for all three fields, even after one fails.
	''' </summary>
	Private Sub UpdateContext()
		Dim Allow As Boolean

		Allow = AllowUpd
		Allow = Allow And GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode)
		Allow = Allow And GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)
		Allow = Allow And GU.IsFieldValid(Trim(GComboPrinter.BoundText) <> "", lblPrinter)
           ' For example, editing a record with CompanyCode "B" while the current company is "A"
           ' disables OK even if every field is filled.
           If Create = False And GGlobal.UI.Company.Code.Value <> Background.CompanyCode.Value Then Allow = False

		cmdOK.Enabled = Allow
	End Sub

	Private Sub GComboPrinter_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboPrinter.Change
		' Any edit marks the form dirty and re-evaluates whether OK is enabled; the two handlers
		' below do the same.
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

#End Region

   End Class

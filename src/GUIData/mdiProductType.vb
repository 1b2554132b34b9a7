' A child window of the main form that creates a product type or edits one, with its code, label
' and per-language labels. The caller sets Create, and for an existing record
' ProductTypeCompanyCode and ProductTypeCode, before the form loads. Load fetches the record,
' decides ownership and read-only state, then sets the captions. Edits set Modify and rerun
' UpdateContext, which gates the OK button. OK adds the record or saves an update together with
' optional ticket relabelling and language labels, and Closing unregisters the form from the main
' window.
Option Strict Off
Option Explicit On

Imports GUI.GErrorMessage
Imports GBasic.VB6.GFormEventManager

Friend Class mdiProductType
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The form is registered here, after InitializeComponent, so MDIKey is set before Closing
    ''' tries to remove it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
	    Me.MdiParent = GGlobal.mdiMainForm
	    GGlobal.mdiMainForm.Show()
	    Call Form_Initialize_Renamed()
	End Sub

    'UPGRADE_NOTE: Object ProductTypeCode may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
    Public ProductTypeCode As New GBasic.GBString
    'UPGRADE_NOTE: Object ProductTypeCompanyCode may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
    Public ProductTypeCompanyCode As New GBasic.GBString
	''' <summary>
	''' Must be set before Load, since Load, LoadIcon, LoadMessage and UpdateContext all branch on
	''' it.
	''' </summary>
	Public Create As Boolean

	' Parent stuff
	Private MDIKey As String
	
	Private ProductType As New GData.GProductType 'UPGRADE_WARNING: Couldn't resolve default property of object ProductType. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
	''' <summary>
	''' Set by the change handlers and the names manager, and cleared at the end of Load and after a
	''' successful save, so Closing only warns about edits made by the user.
	''' </summary>
	Private Modify As Boolean
	''' <summary>
	''' Text and title of the question asked before relabelling tickets, both filled by LoadMessage.
	''' </summary>
	Private STicketUp As String
	Private TTicketUp As String
	Private LanguageLabels() As GData.GLabelView 'UPGRADE_WARNING: Arrays in structure LanguageLabels may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFA8-A9ADC44ABF3D"'
	''' <summary>
	''' Set only when the names manager reports a change, and it tells cmdOk_Click to rewrite the
	''' localized labels.
	''' </summary>
	Private bUpdateLanguageLabels As Boolean

    ''' <summary>
    ''' New records are always owned, and admins own every record; other users own one only if it
    ''' has no external reference and belongs to the current company.
    ''' </summary>
    Private IsOwner As Boolean
    Private AllowUpd As Boolean

	''' <summary>
	''' Message numbers passed with 18 to GGlobal.MMessage.FindMessage.
	''' </summary>
	Private Enum ELabel
		ETitle = 0
		ETitleNew = 1
		ELFraId = 3
		ELlblLabel = 7
		ESTicketUp = 8
		ETTicketUp = 9
	End Enum
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		Me.Close()
		
	End Sub
	
	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		
		GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIData_ProductType.htm")
		
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		
		Dim ErrorMessage As New GUI.GErrorMessage
		Dim MessageBoxMessage As New GUI.GMessageBox
		
		Dim Result As Boolean
		Dim UpdLabel As Boolean
		Dim CloseForm As Boolean
		
		CloseForm = False
		Result = True
		
		' With no edits Result stays True, so the form simply closes without touching data.
		If Modify Then
			
			GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
			If Create Then ProductType.CompanyCode.Value = GGlobal.UI.Company.Code.Value
			ProductType.Code.Value = mskCode.Text
			
			' Ticket relabelling is considered only for an existing record whose stored label
			' differs from the trimmed text, e.g. stored "Wine" and typed " Wine " compare equal,
			' so UpdLabel stays False.
			If Not Create And ProductType.Label.Value <> Trim(mskLabel.Text) Then
				UpdLabel = True
			Else
				UpdLabel = False
			End If
			
			ProductType.Label.Value = mskLabel.Text
			
			If Create Then
				Result = ProductType.AddNew(True)
			Else
				' The update, the ticket rebuild and the language labels share this transaction,
				' and their combined Result is passed to EndTransaction.
				GDataGDGlobal_definst.GD.BeginTransaction()
				Result = ProductType.Update(False)
				
				If Result And UpdLabel Then
					Dim AllTickets As GData.GCollectionGTicket
                    AllTickets = ProductType.GetAllTickets
					If AllTickets.Count > 0 Then
						' Tickets are rebuilt only if the product type has tickets and the answer
						' is Yes; CloseForm then closes the form even when the rebuild fails.
						If GUI.GMessageBox.Question(STicketUp, TTicketUp, MsgBoxStyle.OkOnly) = MsgBoxResult.Yes Then
							Result = GDataGDGlobal_definst.GD.RebuildAllTicketLabelFromCategories(AllTickets, False)
							CloseForm = True
						End If
					End If
				End If
				
				If Result And bUpdateLanguageLabels Then
					Result = UpdateLanguageLabels
				End If
				
				GDataGDGlobal_definst.GD.EndTransaction(Result)
			End If
			
			GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
			
		End If
		
		' After a failure the error is shown and the form stays open for correction, unless a
		' ticket rebuild was attempted.
		If Result Then
			Modify = False
			Me.Close()
		Else
			ErrorMessage.Display(GDataGDGlobal_definst.GD.Error)
			If CloseForm Then
				Me.Close()
			End If
		End If
		
	End Sub
	
	Private Sub mdiProductType_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		
        ' Focus errors are ignored, for instance on a label box disabled for a non-owner.
        On Error Resume Next
        If (Create) Then
            mskCode.Focus()

        Else
            mskLabel.Focus()
        End If

	End Sub
	
	'UPGRADE_WARNING: Event mdiProductType.Activate may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	
	Private Sub Form_Initialize_Renamed()
		
		' Str(7) yields " 7", so Trim gives the key "7", and the counter then moves to 8 for the
		' next form.
		MDIKey = Trim(Str(GGlobal.mdiMainForm.MDIKey))
		
		GGlobal.mdiMainForm.MDIs.Add(Me, MDIKey)
		
		GGlobal.mdiMainForm.MDIKey = GGlobal.mdiMainForm.MDIKey + 1
		
	End Sub
	
	Private Sub mdiProductType_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		AllowUpd = GGlobal.UI.Cashier.Allow("SGDProductTypeUpd")

		GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
        GGlobal.mdiMainForm.CenterMDI(Me)
		' The code mask is five "A" positions for long product codes and one otherwise.
		mskCode.Mask = New String("A", IIf(GDataGDGlobal_definst.GD.IsLongProductCode, 5, 1))

        If Not Create Then
            lblCodeValue.BackColor = System.Drawing.SystemColors.Control
            lblCodeValue.Visible = True
            mskCode.Visible = False
            ' If the record is not found the fields stay blank and IsOwner stays False, so
            ' UpdateContext keeps OK disabled.
            If GDataGDGlobal_definst.GD.FindProductType(ProductTypeCompanyCode, ProductTypeCode, ProductType) Then
                lblCodeValue.Text = ProductType.Code.Value
                mskCode.Text = ProductType.Code.Value
                mskLabel.Text = ProductType.Label.Value
                LanguageLabels = GData.GProductType.FindAllLabels(ProductType.CompanyCode, ProductType.Code)


                If UI.Cashier.IsAdmin Then
                    IsOwner = True
                Else
                    IsOwner = (String.IsNullOrEmpty(ProductType.ExternalRef.Value) And (UI.Company.Code.Value = ProductType.CompanyCode.Value))
                End If
                
                ' Non-owners see the owning company code and cannot edit the label.
                If IsOwner Then
                    ' interaction 
                    lblCompanyCode.Visible = False
                    lblCompanyCodeValue.Visible = False
                Else
                    ' no interaction 
                    mskLabel.GEnabled = False
                    lblCompanyCode.Visible = True
                    lblCompanyCodeValue.Visible = True
                    lblCompanyCodeValue.Text = ProductType.CompanyCode.Value
                End If


            End If
        Else
            lblCodeValue.Visible = False
            mskCode.Visible = True
            lblCompanyCode.Visible = False
            lblCompanyCodeValue.Visible = False
            IsOwner = True
        End If
		
		Call LoadIcon
		
		Call LoadMessage()
		
		picProd.BackColor = System.Drawing.SystemColors.Control
		
		Call UpdateContext()
		
		' Reset here so that Change events raised while the boxes were filled do not count as user
		' edits.
		bUpdateLanguageLabels = False
		
		Modify = False
		' The designed size becomes the minimum before the form is maximized.
		Me.MinimumSize = Me.Size
		Me.WindowState = Windows.Forms.FormWindowState.Maximized
		
		GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	Private Sub mdiProductType_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		
		Dim MessageBoxMessage As New GUI.GMessageBox
		
		' Only existing records with update rights prompt; answering No cancels the close before
		' the form is unregistered.
		If Modify And (Not Create) And AllowUpd Then
			
            If (GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No) Then
                e.Cancel = True
                Exit Sub
            End If
		End If
		
		If GGlobal.mdiMainForm.MDIs.Contains(MDIKey) Then
			GGlobal.mdiMainForm.MDIs.Remove(MDIKey)
		End If
		
		' When no other form of this type remains open, the product type list is shown in its
		' place.
		If GGlobal.UI.ReturnList Then
			If Not GGlobal.mdiMainForm.IsOpen(Me.GetType) Then
				Me.Hide()
				GGlobal.ShowFormList(GetType(frmProductTypeList))
			End If
		End If
		
	End Sub
	
	Private Sub LoadIcon()
        If Create Then
            Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.ProductCategory-New")
            picProd.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.ProductCategory-New", 32, 32)
        Else
            Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.ProductCategory")
            picProd.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.ProductCategory", 32, 32)
        End If
	End Sub
	
	Private Sub LoadMessage()
        If Create Then
            Text = GGlobal.MMessage.FindMessage(18, ELabel.ETitleNew)
        Else
            Text = GGlobal.MMessage.FindMessage(18, 0) + " " + ProductType.Code.Value
        End If

        ' The title gets a read-only suffix for non-owners or users without update rights.
        If Not IsOwner Or Not AllowUpd Then
            Text += " " + UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
        End If

        cmdHelp.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
		
        fraId.Text = GGlobal.MMessage.FindMessage(18, 3)
		
		lblCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
		
		lblCompanyCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCompanyCode)
		
		cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
		
		cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
		
		lblLabel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
		
        STicketUp = GGlobal.MMessage.FindMessage(18, ELabel.ESTicketUp)

		TTicketUp = GGlobal.MMessage.FindMessage(18, ELabel.ETTicketUp)
	End Sub
	
	''' <summary>
	''' OK is enabled only when the user has rights, owns the record and both fields are non-blank.
	''' VB's And does not short-circuit, so IsFieldValid runs for both fields even after an earlier
	''' check fails.
	''' </summary>
	Private Sub UpdateContext()

        Dim AllowSave As Boolean

        AllowSave = AllowUpd
		
		'mskCode
		AllowSave = AllowSave And (UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode))
		
		'mskLabel
		AllowSave = AllowSave And (UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel))

        'IsOwner
        AllowSave = AllowSave And IsOwner

		'Button
		cmdNamesManager.Enabled = Not Create
		cmdOK.Enabled = AllowSave
		
	End Sub
	
	Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
		
		Modify = True
		
		Call UpdateContext()
		
	End Sub
	
	Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
		
		Modify = True
		
		Call UpdateContext()
		
	End Sub
	
	Private Sub cmdNamesManager_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNamesManager.Click
		
		' The names manager gets an editable flag matching ownership and rights, and its True
		' result marks the labels for saving on OK.
		If frmNamesManager.Display(ProductType.Code.Value, mskLabel.Text, IsOwner And AllowUpd, LanguageLabels) Then
			Modify = True
			bUpdateLanguageLabels = True
		End If
		
	End Sub
	
	''' <summary>
	''' Replaces all localized labels by deleting them, then re-adding each entry in LanguageLabels.
	''' It runs in its own transaction, which is nested inside the one opened by cmdOk_Click.
	''' </summary>
	Private Function UpdateLanguageLabels() As Boolean
		
		Dim OK As Boolean
		Dim LanguageLabel As GData.GLabelView
		
		
		GDataGDGlobal_definst.GD.BeginTransaction()
		
		OK = ProductType.DeleteLocalizedLabels(False)
		
		If OK Then
			For	Each LanguageLabel In LanguageLabels
				' Entries with empty text are skipped, so clearing a language's name removes that
				' label.
				If Not String.IsNullOrEmpty(LanguageLabel.Label) Then
					OK = ProductType.AddNewLocalizedLabel(LanguageLabel, False)
					If Not OK Then
						UpdateLanguageLabels = False
						' The loop stops at the first failed insert, and OK carries that failure
						' to EndTransaction and the return value.
						Exit For
					End If
				End If
			Next LanguageLabel
		End If
		
		GDataGDGlobal_definst.GD.EndTransaction(OK)
		
		UpdateLanguageLabels = OK
		
	End Function
End Class

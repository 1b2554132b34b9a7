Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class mdiTax
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Message indexes within message group 61, used with FindMessage.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        ETitleNew = 1
        ELFraId = 5
        EColStartDate = 8
        EColEndDate = 9
        EColRate = 10
        ELfraper = 11
        ELFiscalId = 12
    End Enum
	
	
    ''' <summary>
    ''' Read in Load to find the tax when Create is False.
    ''' </summary>
    Public TaxCode As New GBasic.GBString 'Code taxe
    Public TaxCompanyCode As New GBasic.GBString 'Identifiant de l'agence propriétaire
	Public Create As Boolean
	Private Tax As New GData.GTax
	Private MDIKey As String
	Private Modify As Boolean
	
	''' <summary>
	''' These index both the grid columns and the second dimension of Y.
	''' </summary>
	Private Const CSTART As Short = 0
	Private Const CRATE As Short = 1
	Private Const NBCOL As Short = 2
	
	''' <summary>
	''' Number of rows in Y and the grid. New and Delete keep it in step with the array.
	''' </summary>
	Private NbrP As Integer
	Private Y As New GUI.GXArray
	
	Private IsOwner As Boolean
	Private AllowUpd As Boolean
	
	Public Sub New()
		MyBase.New()
		
		InitializeComponent()
		
		MDIParent = GGlobal.mdiMainForm
		
		GGlobal.mdiMainForm.Show()
		Form_Initialize_Renamed()
	End Sub
	
	
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Close()
	End Sub
	
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		
		Dim CurrentLine As Short
		Dim MsgResponse As GUI.GDeclaration.ETypeMessageBox
		Dim MMessageBox As New GUI.GMessageBox
		
		' Any error ends the delete without a message.
		On Error GoTo LError
		
		CurrentLine = List.Bookmark
		If GUI.GMessageBox.Display(MsgResponse) = MsgBoxResult.Yes Then
			CurrentLine = List.Bookmark
			NbrP = NbrP - 1
			
			If NbrP <> 0 Then
				' Not called when the last row is being removed.
				List.Update()
			End If
			
			Y.Delete(1, CurrentLine)
			
			' After deleting, the previous row is selected, or row 0 when the first row was
			' deleted.
			If NbrP > 0 Then
				If CurrentLine > 0 Then
					List.Bookmark = CurrentLine - 1
				Else
					List.Bookmark = 0
				End If
			End If
			
			List.Refresh()
			
			Modify = True
			
			If NbrP = 0 Then
				cmdDelete.Enabled = False
			End If
		End If
		
LError: 
	End Sub
	
	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		
		GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIData_Tax.htm")
	End Sub
	
	Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
		
		NbrP = NbrP + 1
		
		If NbrP <> 1 Then
			' Commits a pending cell edit before the array changes shape.
			List.Update()
			Y.Insert(1, NbrP - 1)
		Else
			' The first row needs Redim because there is no row to insert after. This gives rows 0
			' to 0 and columns 0 to 1.
			Y.Redim(0, NbrP - 1, 0, 1)
		End If
		
		' A new period starts now with rate "0".
		Y.Value(NbrP - 1, CSTART) = Now.ToString
		Y.Value(NbrP - 1, CRATE) = "0"
		List.Bookmark = NbrP - 1
		
		Modify = True
		List.Refresh()
		
		cmdDelete.Enabled = True
		
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		
		Dim Rate As New GBasic.GBDouble
		Dim StartDate As New GBasic.GBDate
		Dim EndDate As New GBasic.GBDate
		Dim I As Short
		Dim ReturnTransaction As Boolean
		Dim MMessage As New GUI.GErrorMessage
		
		ReturnTransaction = True
		
		' Commits a pending cell edit so the last typed value reaches Y before it is read.
		List.Update()
		
		If Modify Then
			
			' Fields are copied into Tax before the transaction. A new tax gets the current user's
			' company code; an existing tax keeps the one it was loaded with.
			GGlobal.mdiMainForm.Cursor = Cursors.WaitCursor
			
			'UPGRADE_WARNING: Couldn't resolve default property of object Tax.CompanyCode. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If Create Then Tax.CompanyCode.Value = GGlobal.UI.Company.Code.Value
			'UPGRADE_WARNING: Couldn't resolve default property of object Tax.Code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Tax.Code.Value = mskCode.Text
			'UPGRADE_WARNING: Couldn't resolve default property of object Tax.Label. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Tax.Label.Value = mskLabel.Text
			'UPGRADE_WARNING: Couldn't resolve default property of object Tax.FiscalId. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Tax.FiscalId.Value = txtFiscalId.Text
			ReturnTransaction = UpgradeSupport.GDataGDGlobal_definst.GD.BeginTransaction
			
			If ReturnTransaction Then
				If Create Then
					'UPGRADE_WARNING: Couldn't resolve default property of object Tax.AddNew(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					ReturnTransaction = Tax.AddNew(False)
				Else
					'UPGRADE_WARNING: Couldn't resolve default property of object Tax.Update(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					ReturnTransaction = Tax.Update(False)
					If ReturnTransaction Then
						'UPGRADE_WARNING: Couldn't resolve default property of object Tax.DeleteAllPeriod(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						Tax.DeleteAllPeriod(False)
					End If
				End If
				
				If ReturnTransaction Then
					For I = 0 To NbrP - 1
						' Rows whose rate is not numeric, including blank rates loaded from null,
						' are not saved. A start date that is not a date is saved as a null date.
						If IsNumeric(Y.Value(I, CRATE)) Then
							If IsDate(Y.Value(I, CSTART)) Then
								'UPGRADE_WARNING: Couldn't resolve default property of object StartDate.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
								StartDate.Value = CDate(Y.Value(I, CSTART))
							Else
								StartDate.SetDateNull()
							End If

							'UPGRADE_WARNING: Couldn't resolve default property of object Rate.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							Rate.Value = CDbl(Y.Value(I, CRATE))
							
							If ReturnTransaction Then
								'UPGRADE_WARNING: Couldn't resolve default property of object Tax.AddNewPeriod(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
								ReturnTransaction = Tax.AddNewPeriod(StartDate, Rate, False)
							End If
							
							' The first failed period stops the loop. The False result goes to
							' EndTransaction and the error of GD is shown.
							If Not ReturnTransaction Then
								Exit For
							End If
						End If
					Next I
				End If
			End If
			
			GGlobal.mdiMainForm.Cursor = Cursors.Default
		End If
		
		UpgradeSupport.GDataGDGlobal_definst.GD.EndTransaction(ReturnTransaction)
		
		If ReturnTransaction Then
			' Modify is cleared before Close so the Closing handler does not ask to confirm.
			Modify = False
			Close()
		Else
			GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True)
		End If
		
	End Sub
	
	Private Sub mdiTax_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		
		On Error Resume Next
		
		If Create Then
			mskCode.Focus()
		Else
			mskLabel.Focus()
		End If
		
		' Each activation moves the selection back to the first row.
		If NbrP > 0 Then
			List.Bookmark = 0
			List.Refresh()
		End If
	End Sub
	
	Private Sub Form_Initialize_Renamed()
		' Str puts a leading space before positive numbers, hence Trim. For example, 7 gives " 7",
		' then "7". The counter is then raised so each open form gets its own key in MDIs.
		MDIKey = Trim(Str(GGlobal.mdiMainForm.MDIKey))
		GGlobal.mdiMainForm.MDIs.Add(Me, MDIKey, Nothing, Nothing)
		GGlobal.mdiMainForm.MDIKey = GGlobal.mdiMainForm.MDIKey + 1
	End Sub
	
	Private Sub mdiTax_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		'UPGRADE_WARNING: Couldn't resolve default property of object GUI.Cashier. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		AllowUpd = GGlobal.UI.Cashier.Allow("SGDTaxUpd")
		
		GGlobal.mdiMainForm.Cursor = Cursors.WaitCursor
		
		GGlobal.mdiMainForm.CenterMDI(Me)
		
		If Not Create Then
			' In edit mode the code is shown as a label and cannot be changed.
			lblCodeValue.BackColor = System.Drawing.SystemColors.Control
			lblCodeValue.Visible = True
			mskCode.Visible = False
			
			If UpgradeSupport.GDataGDGlobal_definst.GD.FindTax(TaxCompanyCode, TaxCode, Tax) Then
				'UPGRADE_WARNING: Couldn't resolve default property of object Tax.Code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				lblCodeValue.Text = Tax.Code.Value
				'UPGRADE_WARNING: Couldn't resolve default property of object Tax.Code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				mskCode.Text = Tax.Code.Value
				'UPGRADE_WARNING: Couldn't resolve default property of object Tax.Label. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				mskLabel.Text = Tax.Label.Value
				'UPGRADE_WARNING: Couldn't resolve default property of object Tax.FiscalId. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				txtFiscalId.Text = Tax.FiscalId.Value
				
				LoadGrid()
				
				' Admins may edit any tax. Other users own it only when ExternalRef is empty and
				' the tax belongs to their company. Non-owners get a read-only form that shows the
				' owning company code.
				If GGlobal.UI.Cashier.IsAdmin Then
					IsOwner = True
				Else
					'UPGRADE_WARNING: Couldn't resolve default property of object Tax.ExternalRef. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					'UPGRADE_WARNING: Couldn't resolve default property of object GUI.Company. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
					'UPGRADE_WARNING: Couldn't resolve default property of object Tax.CompanyCode. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    IsOwner = String.IsNullOrEmpty(Tax.ExternalRef.Value) And GGlobal.UI.Company.Code.Value = Tax.CompanyCode.Value
				End If
				
				If IsOwner Then
					lblCompanyCode.Visible = False
					lblCompanyCodeValue.Visible = False
				Else
					cmdNew.Enabled = False
					cmdDelete.Enabled = False
					List.AllowUpdate = False
					mskLabel.GEnabled = False
					txtFiscalId.Enabled = False
					lblCompanyCode.Visible = True
					lblCompanyCodeValue.Visible = True
					'UPGRADE_WARNING: Couldn't resolve default property of object Tax.CompanyCode. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					lblCompanyCodeValue.Text = Tax.CompanyCode.Value
				End If
			End If
		Else
			IsOwner = True
			
			lblCodeValue.Visible = False
			mskCode.Visible = True
			
			' NbrP is still 0 here, so rows are sized with upper bound -1 before binding.
			Y.Redim(0, NbrP - 1, 0, 1)
			
			Y.BindToGrid(List)
			
			lblCompanyCode.Visible = False
			lblCompanyCodeValue.Visible = False
		End If
		
		LoadMessage()
		UpdateContext()
		
		picBoy.BackColor = System.Drawing.SystemColors.Control
		
		If NbrP = 0 Then
			cmdDelete.Enabled = False
		End If
		
		' Loading texts raises the change handlers, which set Modify. It is reset so an unedited
		' form closes without a prompt.
		Modify = False
		
		' Uses the loaded size as the minimum before maximizing, so restoring cannot shrink the
		' form below it.
		Me.MinimumSize = Me.Size
		
		Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
		
		GGlobal.mdiMainForm.Cursor = Cursors.Default
	End Sub
	
	Private Sub mdiTax_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		Dim MsgResponse As GUI.GDeclaration.ETypeMessageBox
		Dim MMessageBox As New GUI.GMessageBox
		
		' Confirmation is asked only when editing an existing tax with update rights. New taxes
		' and read-only forms close without a prompt. Answering No cancels the close.
		If Modify And (Create = False) And AllowUpd Then
			MsgResponse = GUI.GDeclaration.ETypeMessageBox.ETMBCancel
			If GUI.GMessageBox.Display(MsgResponse) = MsgBoxResult.No Then
				e.Cancel = True
				Exit Sub
			End If
		End If
		
		' Removes this form's entry from MDIs, keyed by MDIKey.
		If GGlobal.mdiMainForm.MDIs.Contains(MDIKey) Then
			GGlobal.mdiMainForm.MDIs.Remove(MDIKey)
		End If
		
        ' Returns to the tax list only when ReturnList is set and IsOpen reports no form of this
        ' type.
        If GGlobal.UI.ReturnList Then
            If Not GGlobal.mdiMainForm.IsOpen(Me.GetType()) Then
                Hide()
                GGlobal.ShowFormList(GetType(frmTaxList))
            End If
        End If
	End Sub
	
	Private Sub LoadMessage()
		
		'Titre de la fiche
		If Create Then
			Text = GGlobal.MMessage.FindMessage(61, ELabel.ETitleNew)
		Else
			'UPGRADE_WARNING: Couldn't resolve default property of object Tax.Code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Text = GGlobal.MMessage.FindMessage(61, ELabel.ETitle) & " " & Tax.Code.Value
		End If
		' Adds the no-update message to the title when the form is read-only.
		If (Not IsOwner) Or (Not AllowUpd) Then
			'UPGRADE_WARNING: Couldn't resolve default property of object GUI.Translator. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
			Text = Text & " " & UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
		End If
		
		'UPGRADE_WARNING: Couldn't resolve default property of object GUI.Translator. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		cmdHelp.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
		
		'UPGRADE_WARNING: Couldn't resolve default property of object GUI.Translator. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
		'UPGRADE_WARNING: Couldn't resolve default property of object GUI.Translator. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
		
		'Identification
		fraId.Text = GGlobal.MMessage.FindMessage(61, ELabel.ELFraId)
		
		'UPGRADE_WARNING: Couldn't resolve default property of object GUI.Translator. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		lblCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
		'UPGRADE_WARNING: Couldn't resolve default property of object GUI.Translator. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		lblCompanyCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCompanyCode)
		'UPGRADE_WARNING: Couldn't resolve default property of object GUI.Translator. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		lblLabel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
		
		'Grille
		List.Columns(CSTART).Caption = GGlobal.MMessage.FindMessage(61, ELabel.EColStartDate)
		List.Columns(CRATE).Caption = GGlobal.MMessage.FindMessage(61, ELabel.EColRate)
		
		'Periode
		FraPeriod.Text = GGlobal.MMessage.FindMessage(61, ELabel.ELfraper)
		
		'create
		'UPGRADE_WARNING: Couldn't resolve default property of object GUI.Translator. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		cmdDelete.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
		'UPGRADE_WARNING: Couldn't resolve default property of object GUI.Translator. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		cmdNew.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
		
		'Fiscal Id
		lblFiscalId.Text = GGlobal.MMessage.FindMessage(61, ELabel.ELFiscalId)
		
	End Sub
	
	Private Sub UpdateContext()
		Dim Complete As Boolean
		
		' OK needs update rights, ownership, and a non-blank label and code. "And" rather than
		' "AndAlso" means IsFieldValid runs for both fields even once Complete is False.
		Complete = AllowUpd And IsOwner
		
		'UPGRADE_WARNING: Couldn't resolve default property of object GUI.IsFieldValid(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Complete = Complete And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)
		'UPGRADE_WARNING: Couldn't resolve default property of object GUI.IsFieldValid(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Complete = Complete And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode)
		
		' Delete is enabled only for editable forms that have at least one row.
		cmdDelete.Enabled = AllowUpd And IsOwner And NbrP > 0
		cmdOK.Enabled = Complete
	End Sub
	
	Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub LoadGrid()
		
		Dim SelectQuery As String
		Dim RsLineData As GBasic.GMDBResultSet = Nothing
		Dim Rate As New GBasic.GBDouble
		Dim StartDate As New GBasic.GBDate
		Dim I As Integer
		
		SelectQuery = "SELECT InternalRef,StartDate,Rate"
		SelectQuery = SelectQuery & " FROM TaxPeriod "
		'UPGRADE_WARNING: Couldn't resolve default property of object Tax.CompanyCode. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		SelectQuery = SelectQuery & " WHERE CompanyCode " & Tax.CompanyCode.VBtoSQLEgal
		'UPGRADE_WARNING: Couldn't resolve default property of object Tax.Code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		SelectQuery = SelectQuery & " AND Tax_Code " & Tax.Code.VBtoSQLEgal
		' Rows load in start date order, and the save writes them back in grid order.
		SelectQuery = SelectQuery & " ORDER BY StartDate "
		
		UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SelectQuery, RsLineData, NbrP)
		
		' NbrP comes from the query row count, so Y has exactly one row per result row and the
		' loop walks both in step.
		Y.Redim(0, NbrP - 1, 0, 1)
		
		For I = Y.LowerBound(1) To Y.UpperBound(1)
			'UPGRADE_WARNING: Couldn't resolve default property of object RsLineData().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			StartDate.Value = CDate(RsLineData.rdoColumns("StartDate").Value)
			
			' A null start date leaves the cell empty.
			If Not StartDate.DateIsNull Then
				Y.Value(I, CSTART) = StartDate.Value
			End If
			
			'UPGRADE_WARNING: Couldn't resolve default property of object RsLineData().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Rate.Value = CDbl(RsLineData.rdoColumns("Rate").Value)
			
			' A null rate is stored as "", which displays blank and is skipped on save.
			If Rate.DoubleIsNull Then
				Y.Value(I, CRATE) = ""
			Else
				Y.Value(I, CRATE) = Rate.Value
			End If
			
			RsLineData.MoveNext()
		Next I
		
		RsLineData.Close()
		Y.BindToGrid(List)
	End Sub
	
	Private Sub List_BeforeColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles List.BeforeColUpdate
		
		On Error GoTo LError
		
		Dim LastBookmark As Short
		Dim StrData As String
		Dim CheckDate As Date
		Dim CheckRate As Double
		
		Select Case e.ColIndex
			Case CSTART
				
				'UPGRADE_WARNING: Couldn't resolve default property of object List.Columns.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				CheckDate = CDate(List.Columns.Item(e.ColIndex).Value)
				
			Case CRATE 
				
				'UPGRADE_WARNING: Couldn't resolve default property of object List.Columns.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                StrData = List.Columns.Item(e.ColIndex).Value
				
				' FormatText shows rates with a "%" suffix, so a trailing "%" is stripped before
				' converting. For example, "5.5%" becomes "5.5", then 5.5.
				If Strings.Right(StrData, 1) = "%" Then
					'UPGRADE_WARNING: Couldn't resolve default property of object List.Columns(e.ColIndex).Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					List.Columns.Item(e.ColIndex).Value = CDbl(Strings.Left(StrData, Len(StrData) - 1))
				End If
                CheckRate = CDbl(List.Columns.Item(e.ColIndex).Value)
		End Select
		Modify = True
		
		Exit Sub
LError: 
		LastBookmark = List.Bookmark 'AnciennecopySelect bookmark position
		
		Select Case e.ColIndex
			Case CSTART
				'UPGRADE_WARNING: Couldn't resolve default property of object e.OldValue. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				List.Columns.Item(e.ColIndex).Value = CDate(e.OldValue)
				' Y is restored at the same row so the array stays equal to the grid.
				Y.Value(LastBookmark, e.ColIndex) = CDate(e.OldValue)
			Case CRATE
				'UPGRADE_WARNING: Couldn't resolve default property of object List.Columns.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                List.Columns.Item(e.ColIndex).Value = CDbl(Strings.Replace(CStr(e.OldValue), "%", ""))
                Y.Value(LastBookmark, e.ColIndex) = CDbl(Strings.Replace(CStr(e.OldValue), "%", ""))
		End Select
	End Sub
	
	Private Sub List_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles List.FormatText
		Dim DateBatch As New GBasic.GBDate
		
		' Empty cells are left unformatted, so a null date or rate stays blank.
		If e.Value <> "" Then
			Select Case e.ColIndex
				Case CSTART
					
					DateBatch.Value = CDate(e.Value)
					e.Value = DateBatch.DateFormatString
					
				Case CRATE
					
					' The backslash makes "%" a literal character; an unescaped "%" in Format
					' multiplies by 100. For example, 5.5 shows as "5.50 %".
					e.Value = VB6.Format(e.Value, "##0.00 \%")
			End Select
		End If
	End Sub
	
	Private Sub txtFiscalId_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFiscalId.TextChanged
		Modify = True
		Call UpdateContext()
	End Sub
     
End Class

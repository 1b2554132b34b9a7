Option Strict Off
Option Explicit On
''' <summary>
''' Edits a unit: its label, its reference unit and how many of them it holds. The code is shown,
''' not edited; frmNewUnit creates the unit and hands it over in Unit.
''' </summary>
Friend Class mdiUnit
	Inherits System.Windows.Forms.Form

	Public Unit As New GData.GUnit
	Private MDIKey As String
	Private Modify As Boolean
	Private AllowUpd As Boolean
	Private IsOwner As Boolean
	Private formLoaded As Boolean

	Private Enum ELabel
		ETitle
		ECode
		ERefUnit
		ENumberOfRefUnit
	End Enum

	Public Sub New()
		MyBase.New()
		InitializeComponent()
		MdiParent = GGlobal.mdiMainForm
		GGlobal.mdiMainForm.Show()
		' Each open editor is kept in MDIs under its own key, so the list can find it.
		MDIKey = Trim(Str(GGlobal.mdiMainForm.MDIKey))
		GGlobal.mdiMainForm.MDIs.Add(Me, MDIKey)
		GGlobal.mdiMainForm.MDIKey = GGlobal.mdiMainForm.MDIKey + 1
	End Sub

	Private Function FindMsg(ByVal Label As ELabel) As String
		Return GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDUnit, Label)
	End Function

	Private Sub mdiUnit_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		GGlobal.mdiMainForm.CenterMDI(Me)
		AllowUpd = GGlobal.UI.Cashier.Allow("SGDUnitUpd")
		' A unit of another company, or one kept by an outside system, is shown read-only.
		IsOwner = GGlobal.UI.Company.Code.Value = Unit.CompanyCode.Value And String.IsNullOrEmpty(Unit.ExternalRef.Value)

		For Each RefUnit As GData.GDeclaration.ERefUnit In [Enum].GetValues(GetType(GData.GDeclaration.ERefUnit))
			cmbRefUnit.Items.Add(New GBasic.GItem(CStr(CInt(RefUnit)), "", UpgradeSupport.GDataGDGlobal_definst.GD.MMessage.FindMessage(GData.GDeclaration.EGDDomain.EGDDRefUnit, RefUnit)))
			If RefUnit = Unit.RefUnit Then cmbRefUnit.SelectedIndex = cmbRefUnit.Items.Count - 1
		Next
		lblCodeValue.Text = Unit.Code.Value
		mskLabel.Text = Unit.Label.Value
		mskNumberOfRefUnit.Text = CStr(Unit.NumberOfRefUnit.Value)

		With UpgradeSupport.GUIGUIGlobal_definst.GU.Translator
			Me.Text = FindMsg(ELabel.ETitle) & " " & Unit.Code.Value
			If Not (IsOwner And AllowUpd) Then Me.Text = Me.Text & " " & .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
			lblLabel.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
			cmdOK.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
			cmdCancel.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
		End With
		lblCode.Text = FindMsg(ELabel.ECode)
		lblRefUnit.Text = FindMsg(ELabel.ERefUnit)
		lblNumberOfRefUnit.Text = FindMsg(ELabel.ENumberOfRefUnit)

		formLoaded = True
		Modify = False
		UpdateContext()
	End Sub

	Private Sub UpdateContext()
		If Not formLoaded Then Exit Sub
		Dim Ok As Boolean = AllowUpd And IsOwner
		Ok = Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)
		Ok = Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(IsNumeric(mskNumberOfRefUnit.Text), lblNumberOfRefUnit)
		cmdOK.Enabled = Ok
	End Sub

	Private Sub Field_Changed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.TextChanged, mskNumberOfRefUnit.TextChanged, cmbRefUnit.SelectedIndexChanged
		Modify = True
		UpdateContext()
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Unit.Label.Value = mskLabel.Text
		If cmbRefUnit.SelectedItem IsNot Nothing Then Unit.RefUnit = CInt(CType(cmbRefUnit.SelectedItem, GBasic.GItem).Code)
		Unit.NumberOfRefUnit.Value = CLng(mskNumberOfRefUnit.Text)
		If Unit.Update(True) Then
			Modify = False
			Me.Close()
		Else
			GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True)
		End If
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub

	Private Sub mdiUnit_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		' A changed unit is closed only once the user agrees to lose the change.
		If Modify And AllowUpd And IsOwner Then
			If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
				e.Cancel = True
				Exit Sub
			End If
		End If
		If GGlobal.mdiMainForm.MDIs.Contains(MDIKey) Then GGlobal.mdiMainForm.MDIs.Remove(MDIKey)
		If GGlobal.UI.ReturnList Then
			If GGlobal.mdiMainForm.IsOpen(Me.GetType) Then Exit Sub
			Me.Hide()
			GGlobal.ShowFormList(GetType(frmUnitList))
		End If
	End Sub
End Class

Option Strict Off
Option Explicit On
''' <summary>
''' Creates (Create) or edits the support type SupportTypeCode of SupportTypeCompanyCode: its
''' label, its medium and its erase length. The coder heatings of the type are kept as they are.
''' </summary>
Friend Class mdiSupportType
	Inherits System.Windows.Forms.Form

	Public Create As Boolean
	Public SupportTypeCode As String = ""
	Public SupportTypeCompanyCode As String = ""
	Private SupportType As GData.GSupportType
	Private MDIKey As String
	Private Modify As Boolean
	Private AllowUpd As Boolean
	Private IsOwner As Boolean
	Private formLoaded As Boolean

	Private Enum ELabel
		ETitle
		ETitleNew
		ECode
		EKind
		EEraseLength
	End Enum

	Public Sub New()
		MyBase.New()
		InitializeComponent()
		MdiParent = GGlobal.mdiMainForm
		GGlobal.mdiMainForm.Show()
		MDIKey = Trim(Str(GGlobal.mdiMainForm.MDIKey))
		GGlobal.mdiMainForm.MDIs.Add(Me, MDIKey)
		GGlobal.mdiMainForm.MDIKey = GGlobal.mdiMainForm.MDIKey + 1
	End Sub

	Private Function FindMsg(ByVal Label As ELabel) As String
		Return GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDSupportType, Label)
	End Function

	Private Sub mdiSupportType_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		GGlobal.mdiMainForm.CenterMDI(Me)
		AllowUpd = GGlobal.UI.Cashier.Allow("SGDSupportTypeUpd")
		If Create Then
			SupportType = New GData.GSupportType
			SupportType.CompanyCode = GGlobal.UI.Company.Code.Value
			SupportType.Kind = New GDevice.MediaKind(GDevice.GDeclaration.MediaKindEnum.Paper)
			IsOwner = True
		Else
			SupportType = GData.GSupportType.Find(SupportTypeCompanyCode, SupportTypeCode)
			IsOwner = SupportType IsNot Nothing AndAlso SupportType.CompanyCode = GGlobal.UI.Company.Code.Value
			If SupportType Is Nothing Then SupportType = New GData.GSupportType
		End If
		mskCode.Visible = Create
		lblCodeValue.Visible = Not Create
		lblCodeValue.Text = SupportType.Code
		mskLabel.Text = SupportType.Label
		mskEraseLength.Text = CStr(SupportType.EraseLength)
		For Each Kind As GDevice.GDeclaration.MediaKindEnum In [Enum].GetValues(GetType(GDevice.GDeclaration.MediaKindEnum))
			cmbKind.Items.Add(New GDevice.MediaKind(Kind))
			If SupportType.Kind IsNot Nothing AndAlso SupportType.Kind.Value = Kind Then cmbKind.SelectedIndex = cmbKind.Items.Count - 1
		Next

		With UpgradeSupport.GUIGUIGlobal_definst.GU.Translator
			If Create Then
				Me.Text = FindMsg(ELabel.ETitleNew)
			Else
				Me.Text = FindMsg(ELabel.ETitle) & " " & SupportType.Code
			End If
			If Not (IsOwner And AllowUpd) Then Me.Text = Me.Text & " " & .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
			lblLabel.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
			cmdOK.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
			cmdCancel.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
		End With
		lblCode.Text = FindMsg(ELabel.ECode)
		lblKind.Text = FindMsg(ELabel.EKind)
		lblEraseLength.Text = FindMsg(ELabel.EEraseLength)

		formLoaded = True
		Modify = False
		UpdateContext()
	End Sub

	Private Sub UpdateContext()
		If Not formLoaded Then Exit Sub
		Dim Ok As Boolean = AllowUpd And IsOwner
		If Create Then Ok = Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode)
		Ok = Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)
		Ok = Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(IsNumeric(mskEraseLength.Text), lblEraseLength)
		cmdOK.Enabled = Ok
	End Sub

	Private Sub Field_Changed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.TextChanged, mskLabel.TextChanged, mskEraseLength.TextChanged, cmbKind.SelectedIndexChanged
		Modify = True
		UpdateContext()
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim Ok As Boolean
		SupportType.Label = mskLabel.Text
		SupportType.EraseLength = CInt(mskEraseLength.Text)
		If cmbKind.SelectedItem IsNot Nothing Then SupportType.Kind = CType(cmbKind.SelectedItem, GDevice.MediaKind)
		If Create Then
			SupportType.Code = Trim(mskCode.Text)
			Ok = SupportType.AddNew(New GData.GCoderHeating() {}, True)
		Else
			Ok = SupportType.Update(SupportType.FindAllCoderHeatings(), True)
		End If
		If Ok Then
			SupportTypeCode = SupportType.Code
			SupportTypeCompanyCode = SupportType.CompanyCode
			Modify = False
			Me.Close()
		Else
			GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True)
		End If
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub

	Private Sub mdiSupportType_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		If Modify And AllowUpd And IsOwner And Not Create Then
			If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
				e.Cancel = True
				Exit Sub
			End If
		End If
		If GGlobal.mdiMainForm.MDIs.Contains(MDIKey) Then GGlobal.mdiMainForm.MDIs.Remove(MDIKey)
		If GGlobal.UI.ReturnList Then
			If GGlobal.mdiMainForm.IsOpen(Me.GetType) Then Exit Sub
			Me.Hide()
			GGlobal.ShowFormList(GetType(frmSupportTypeList))
		End If
	End Sub
End Class

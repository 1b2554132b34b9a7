' A dialog that creates a cashier, either blank or copied from the existing cashier whose code is
' in UserCode when Copy is set; callers set both before the form loads, because Load and
' LoadMessage read them. Load fills the profile combo for the current company and, in copy mode,
' looks up the source cashier and preselects its profile. Each edit of code, label or profile
' re-runs UpdateContext, which keeps OK disabled while any of the three is blank. OK saves the
' cashier, opens an mdiUser window holding it and closes, or shows the data layer error.
Option Strict Off
Option Explicit On
Friend Class frmNewUser
	Inherits System.Windows.Forms.Form
	
    Public ProfileCode As New GBasic.GBString
    ''' <summary>
    ''' Code of the source cashier in copy mode; also names the source INI file and is appended to
    ''' the copy title.
    ''' </summary>
    Public UserCode As New GBasic.GBString
    Public Copy As Boolean
	Dim MyForm As New GUI.GForm
	
    ''' <summary>
    ''' Filled by FindCashier in Load; its field values are copied into Cashier on OK.
    ''' </summary>
    Dim CopyCashier As New GData.GCashier
    Dim Cashier As New GData.GCashier
	
	''' <summary>
	''' Message indices passed with group 90 to MMessage.FindMessage; ETitleCopy takes 1 by implicit
	''' increment.
	''' </summary>
	Private Enum ELabel
		ETitle = 0
		ETitleCopy
		ELlblProfile = 2
		ELlblLabel = 6
	End Enum
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' UI.ReturnList decides whether the caller's list is shown again or closed after
		' cancelling.
		If UI.ReturnList = True Then
			ShowAction = EShowAction.EShowList
		Else
			ShowAction = EShowAction.ECloseList
		End If
		Me.Close()
		
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim Ok As Boolean = True
		Dim tmp$
		
		Cursor = Cursors.WaitCursor
		
		' Code, name and profile are set the same way in both modes before the copy branch.
		Cashier.CompanyCode.Value = UI.Company.Code.Value
		Cashier.Code.Value = mskCode.Text
		Cashier.Name.Value = mskLabel.Text
        Cashier.Profile_CompanyCode.Value = UI.Company.Code.Value
		Cashier.Profile_Code.Value = gComboProfile.BoundText
		
		If Copy Then
			' The copied save runs in a transaction whose commit or rollback follows the AddNew
			' result passed to EndTransaction.
			GDataGDGlobal_definst.GD.BeginTransaction()
			
			Cashier.AmountMonitoring.Value = CopyCashier.AmountMonitoring.Value
			Cashier.Calendar_Code.Value = CopyCashier.Calendar_Code.Value
			Cashier.Calendar_CompanyCode.Value = CopyCashier.Calendar_CompanyCode.Value
			Cashier.Calendar_Type.Value = CopyCashier.Calendar_Type.Value
			Cashier.Comment = CopyCashier.Comment
            Cashier.EndDate.Value = CopyCashier.EndDate.Value
            Cashier.FaxNumber = CopyCashier.FaxNumber
			Cashier.Job = CopyCashier.Job
			Cashier.Mail = CopyCashier.Mail
			Cashier.Password = CopyCashier.Password
			Cashier.PortableNumber = CopyCashier.PortableNumber
			' In copy mode the saved profile is the one chosen in the combo, which is preselected
			' with the source cashier's profile.
			Cashier.Profile_Code.Value = gComboProfile.BoundText
			Cashier.Profile_CompanyCode.Value = UI.Company.Code.Value
			Cashier.StartCash.Value = CopyCashier.StartCash.Value
			Cashier.StartDate.Value = CopyCashier.StartDate.Value
			Cashier.Surname = CopyCashier.Surname
			Cashier.TelephonNumber = CopyCashier.TelephonNumber
			Cashier.Valid.Value = CopyCashier.Valid.Value
			
            ' Copy mode passes False to AddNew inside its own transaction; plain mode passes True
            ' with none.
            Ok = Cashier.AddNew(False)
			
			GDataGDGlobal_definst.GD.EndTransaction(Ok)
			
			If Ok Then
                ' Per-user INI folder, GLocalPath\LocalIni\<season>\GUISale\<company>\User\; for
                ' example a source code "A01 " gives A01.INI, copied to the new cashier's trimmed
                ' code plus .INI.
                tmp = GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GUISale\" & UI.Company.Code.Value & "\User\"
				' The settings file is copied only when ExistFile returns a non-empty result, so a
				' source user without one is not an error.
				If GBasicGBGlobal_definst.GB.ExistFile(tmp & Trim(UserCode.Value) & ".INI", True) <> "" Then
					GBasicGBGlobal_definst.GB.CopyFile(tmp & Trim(UserCode.Value) & ".INI", tmp & Trim(Cashier.Code.Value) & ".INI", True)
				End If
			End If
		Else
            Ok = Cashier.AddNew(True)
		End If
		
		Cursor = Cursors.Default
		
		If Ok = True Then
            Dim tmp_frmUser As New mdiUser

            ' The new cashier is handed to the user window keyed by its code.
            tmp_frmUser.Cashiers.Add(Cashier, Cashier.Code.Value, Nothing, Nothing)

            tmp_frmUser.Show()

			Me.Close()
		Else
			GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
		End If

	End Sub
	
	Private Sub frmNewUser_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' Focus errors, such as a control that cannot yet take focus, are ignored.
		On Error Resume Next
		
		mskCode.Focus()
		
	End Sub
	
	Private Sub frmNewUser_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		MyForm.Frm = Me
		MyForm.CenterScreen()
		
		LoadMessage()
		
		LoadCombo()

        ' Runs after LoadCombo so the combo is already configured when its BoundText is
        ' preselected.
        If Copy = True Then
			If GDataGDGlobal_definst.GD.FindCashier(UI.Company.Code, UserCode, CopyCashier) Then
				gComboProfile.BoundText = CopyCashier.Profile_Code.Value
			End If
		End If
		
		picUser.BackColor = System.Drawing.SystemColors.Control
		
		' Called once at load so OK starts disabled while the fields are empty.
		UpdateContext()
		
	End Sub
	
	Private Sub LoadMessage()
		If Copy = False Then
            Text = MMessage.FindMessage(90, ELabel.ETitle)
		Else
            Text = MMessage.FindMessage(90, ELabel.ETitleCopy) & " " & UserCode.Value
		End If
		
		cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(4)
		cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(5)
		fraId.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(38)
		lblCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(9)

		lblLabel.Text = MMessage.FindMessage(90, ELabel.ELlblLabel)
		
	End Sub
	
	Private Sub LoadCombo()
        Dim tmp_sql As String
		
		' The bound value is the trimmed code so it matches Profile_Code values assigned to
		' BoundText; the displayed text joins code and label.
		tmp_sql = " SELECT ltrim(rtrim(Code)) AS CalCode,Code+' '+Label AS CodeLabel"
        tmp_sql = tmp_sql & " FROM Profile "
        tmp_sql = tmp_sql & " WHERE CompanyCode " & UI.Company.Code.VBtoSQLEgal
		tmp_sql = tmp_sql & " ORDER BY Code,Label"
		
		gComboProfile.DSN = GSafeGSGlobal_definst.GSA.DSN
		gComboProfile.SQL = tmp_sql
		gComboProfile.BoundColumn = "CalCode"
		gComboProfile.ListField = "CodeLabel"
		
	End Sub
	
	Private Sub UpdateContext()
		Dim Ok As Boolean
		
		Ok = True

		' VB's And does not short-circuit, so IsFieldValid runs for all three fields even after
		' one fails, letting each label be marked.
		Ok = Ok And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode)
		Ok = Ok And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(gComboProfile.BoundText) <> "", lblProfile)
		Ok = Ok And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)

		cmdOK.Enabled = Ok
		
	End Sub
	
	Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
		UpdateContext()
	End Sub
	
	Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
		UpdateContext()
	End Sub
	
	Private Sub gComboProfile_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles gComboProfile.Change
		UpdateContext()
	End Sub
End Class

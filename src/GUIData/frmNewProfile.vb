' Creates a new profile for the current company, either with authorisations for all of the
' company's services or as a copy of an existing profile's authorisations. The caller sets Copy
' and ProfileCode before the form is shown, and Load uses them to pick the title and to fetch the
' source profile into CopyProfile. OK is enabled only while both the code and the label fields are
' non-blank, and this is checked again on every text change. On OK, creating the profile and
' adding its authorisations run inside one GSA transaction, which is ended with their combined
' result. Success opens the profile's MDI window; failure shows the GD error.
Option Strict Off
Option Explicit On

Friend Class frmNewProfile
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Copy and ProfileCode must be set before the form loads, because Load and LoadMessage read
    ''' them to choose the mode and the title.
    ''' </summary>
    Public Copy As Boolean
    Public ProfileCode As New GBasic.GBString
	Private MyForm As New GUI.GForm
	Private CopyProfile As New GSafe.GProfile
	Private Profile As New GSafe.GProfile
	
	
	Private Enum ELabel
		ETitle = 0
		ETitleCopy
	End Enum
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' Sets the shared ShowAction so the caller knows whether to show the list again or close
		' it.
		If GGlobal.UI.ReturnList Then
			GGlobal.ShowAction = GGlobal.EShowAction.EShowList
		Else
			GGlobal.ShowAction = GGlobal.EShowAction.ECloseList
		End If
		Me.Close()
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim Result As Boolean = True
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		Profile.CompanyCode.Value = GGlobal.UI.Company.Code.Value
		Profile.Code.Value = mskCode.Text
		Profile.Label.Value = mskLabel.Text
		
		UpgradeSupport.GSafeGSGlobal_definst.GSA.BeginTransaction()
		' Each step runs only if the previous one succeeded, so EndTransaction receives False when
		' either AddNew or the authorisation step fails.
		If Copy Then 
			Result = Profile.AddNew()
			If Result Then Result = Profile.CopyAllAutorisations(CopyProfile)
		Else
			Result = Profile.AddNew()
			If Result Then Result = Profile.AddAllAutorisations(GGlobal.UI.Company.CServices)
		End If
		UpgradeSupport.GSafeGSGlobal_definst.GSA.EndTransaction(Result)
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		If Result Then 
			Dim NewMdi As New GUIData.mdiProfile
			NewMdi.ProfileCode.Value = Profile.Code.Value
			NewMdi.Show()
			Me.Close()
		Else
			'UPGRADE_WARNING: Couldn't resolve default property of object GD.Error(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True)
		End If
	End Sub
	
	Private Sub frmNewProfile_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		' Resume Next keeps activation from raising an error if the code field cannot take focus.
		On Error Resume Next
		mskCode.Focus()
	End Sub
	
	Private Sub frmNewProfile_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
		MyForm.Frm = Me
		MyForm.CenterScreen()
		Call LoadMessage()
		
        ' The source profile is looked up only in copy mode; this fills CopyProfile for
        ' cmdOk_Click.
        If Copy Then UpgradeSupport.GSafeGSGlobal_definst.GSA.FindProfile(GGlobal.UI.Company.Code, ProfileCode, CopyProfile)
        picProfile.BackColor = System.Drawing.SystemColors.Control
		' Called once at load so that OK starts disabled while the fields are still empty.
		Call UpdateContext()
	End Sub
	
	Private Sub LoadMessage()
		If Not Copy Then 
			Text = GGlobal.MMessage.FindMessage(241, ELabel.ETitle)
		Else
			Text = GGlobal.MMessage.FindMessage(241, ELabel.ETitleCopy) & " " & ProfileCode.Value
		End If
		
		cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
		cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
		
		fraId.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIdentification)
		lblCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
		lblLabel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
	End Sub
	
	Private Sub UpdateContext()
		Dim Result As Boolean = True
		
		' Trim makes whitespace-only text count as empty. Because And does not short-circuit,
		' IsFieldValid runs for both labels; for example, code "  " with label "X" calls it twice
		' and leaves Result False.
		Result = Result And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode)
		Result = Result And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)
		
		cmdOK.Enabled = Result
	End Sub
	
	Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
		Call UpdateContext()
	End Sub
	
	Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
		Call UpdateContext()
	End Sub
End Class

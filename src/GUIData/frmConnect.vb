' Login dialog that lets a user pick a company from a database-bound combo, signs a cashier in
' with code and password, and reports the outcome through DialogResult. Load sets the captions and
' the combo query, and preselects the company when only one exists. OK loads a newly chosen
' company before connecting, then checks the cashier's permission and, where required, a dongle.
' The mContinue flag carries the result to the Closed handler, so callers should read DialogResult
' once the form has closed.
Option Strict Off
Option Explicit On

Imports GUI.GUIGlobal
Imports GData.GDGlobal
Imports GBasic.GBGlobal
Imports GInvoicing.GIGlobal
Imports GPLApplication.GPLApplication

Friend Class frmConnect
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Set to True only when OK passes every check and any dongle check returns True; the Closed
	''' handler turns it into OK or Cancel.
	''' </summary>
	Private mContinue As Boolean
	Private MyForm As New GUI.GForm
	
	''' <summary>
	''' Message numbers passed to FindMessage with group 2 to get localized captions.
	''' </summary>
	Private Enum ELabel
		ELlblPassword = 3
		ELlblCompanyCode = 5
		ELFraUser = 6
	End Enum
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		Me.Close()
		
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim oPassword As New GBasic.GBString
        Dim bOK As Boolean = True

        GGlobal.UI.Company.Code.Value = GComboExp.BoundText
        GGlobal.UI.Cashier.Code.Value = Trim(mskUserCode.Text)
		oPassword.Value = Trim(mskPassword.Text)
        ' When the chosen code matches GCompany, Name is set to that same value, so the check
        ' after Connect applies; a different code loads that company and its inventory first.
        If GGlobal.UI.Company.Code.Value <> GGlobal.UI.GCompany Then
            bOK = GDataGDGlobal_definst.GD.FindCompany(GGlobal.UI.Company.Code, GGlobal.UI.Company)
            If bOK Then bOK = GInvoicingGIGlobal_definst.GI.InitForInventory(GGlobal.UI.Company.Code)
            If bOK Then GGlobal.UI.Company.BuildCollection()
        Else
            GGlobal.UI.Company.Name.Value = GGlobal.UI.GCompany
        End If

        ' Each step runs only if the previous one succeeded; any failure shows the GD error and
        ' leaves the dialog open.
        If bOK Then bOK = GDataGDGlobal_definst.GD.Connect(GGlobal.UI.Company.Code, GGlobal.UI.Cashier.Code, oPassword, False, GGlobal.UI.Cashier, GGlobal.UI.CashDesk)
        If bOK AndAlso (GGlobal.UI.Company.Name.Value = GGlobal.UI.GCompany And Not GGlobal.UI.Cashier.IsSuperAdmin) Then
            ' For a cashier who is not a super admin under GCompany, the loaded password gets a
            ' suffix appended.
            GGlobal.UI.Cashier.Password.Value = GGlobal.UI.Cashier.Password.Value & "_NOT_VALID"
        End If
        If bOK Then bOK = GGlobal.UI.Cashier.Allow("SGeneralData")

        If Not bOK Then
            GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, False, "", "", Nothing)
            Exit Sub
        End If

        mContinue = True
        ' Only non-admin cashiers of a dongle company are checked; a False result still closes the
        ' form, giving Cancel.
        If GGlobal.UI.Company.WithDongle.Value And Not GGlobal.UI.Cashier.IsAdmin Then
            mContinue = GBasicGBGlobal_definst.GB.Dongle.CheckDongleMsgBox(CShort(GGlobal.UI.Company.Code.Value), False, 0)
        End If

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Me.Close()
        
    End Sub
	
	Private Sub frmConnect_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		On Error Resume Next
		' Puts focus on the company combo when nothing is bound yet, else on the user code; errors
		' are ignored.
		If GComboExp.BoundText = "" Then
			GComboExp.Focus()
		Else
			mskUserCode.Focus()
		End If
	End Sub
	
	Private Sub frmConnect_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.MyForm.Frm = Me
		MyForm.CenterScreen()
		mContinue = False
		Me.Text = GGPLApplication_definst.GetApplicationTitle(GPLApplication.ApplicationEnum.CAL)
		Me.Icon = GGPLApplication_definst.GetApplicationIcon(GPLApplication.ApplicationEnum.CAL)
		
		LoadMessage()
		LoadCombo()
        If GDataGDGlobal_definst.GD.NumberOfCompany = 1 Then
            GComboExp.BoundText = GDataGDGlobal_definst.GD.CompanyCode.Value
        End If
	End Sub
	
	Private Sub frmConnect_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		If mContinue Then
			Me.DialogResult = System.Windows.Forms.DialogResult.OK
		Else
			Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		End If
		
		On Error Resume Next
		' Errors while closing the combo's connection are ignored so the close completes.
		GComboExp.GConnectClose()
		On Error GoTo 0
		
	End Sub
	
	Private Sub LoadMessage()
        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
		lblPassword.Text = GGlobal.MMessage.FindMessage(2, ELabel.ELlblPassword)
        lblUserCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
		lblCompanyCode.Text = GGlobal.MMessage.FindMessage(2, ELabel.ELlblCompanyCode)
		fraUser.Text = GGlobal.MMessage.FindMessage(2, ELabel.ELFraUser)
		
	End Sub
	
	Private Sub LoadCombo()
		Dim SQL As String
        ' CCode is the trimmed code used as the bound value; CodeLabel joins code and name for
        ' display.
        SQL = "SELECT ltrim(rtrim(Code)) as CCode,Code+' '+Name As CodeLabel"
		SQL = SQL & " FROM Company"
		SQL = SQL & " ORDER BY Code,Name"
        GComboExp.DSN = GDataGDGlobal_definst.GD.DSN
		GComboExp.SQL = SQL
        GComboExp.BoundColumn = "CCode"
		GComboExp.ListField = "CodeLabel"
	End Sub
End Class

' Login dialog that checks the chosen company, user code and password before device configuration
' opens. Load fills the company combo from the Company table and sets translated captions. OK
' looks the company up, connects, then requires the SDeviceConfiguration right, and sets
' GGlobal.ReadOnlyUser from the SDeviceConfigurationUpd right. mContinue carries the outcome to
' the Closed handler, which turns it into DialogResult OK or Cancel for the caller.
Option Strict Off
Option Explicit On

Imports GSafe
Imports GData
Imports GBasic
Imports GGlobal

Imports GUI.GDeclaration

Friend Class frmConnect
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Message domain that, paired with an ELabel value, picks this form's own translated captions
	''' in LoadMessage.
	''' </summary>
	Private Const MyDomain As GDeclaration.EUIDeviceDomain = GDeclaration.EUIDeviceDomain.EUIDDConnect
	
	''' <summary>
	''' Set to True only after a fully successful OK; read when the form closes to choose the dialog
	''' result.
	''' </summary>
	Private mContinue As Boolean
	
	''' <summary>
	''' The numbers are message keys within MyDomain, not positions on the form.
	''' </summary>
	Private Enum ELabel
		ELlblPassword = 1
		ELfraUser = 2
		ElblCompany = 3
	End Enum
	
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each step runs only when the previous one succeeded: company lookup, then connection (which
    ''' fills GGlobal.UI.Cashier), then the configuration right check. On any failure GD.Error is
    ''' shown and the form stays open for another attempt.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim UserCode As New GBString
        Dim Password As New GBString
        Dim OK As Boolean
        Dim CashDesk As GCashDesk

        CashDesk = New GCashDesk

        ' The combo's bound value is the trimmed CCode column set up in LoadCombo.
        GGlobal.UI.CompanyCode.Value = GComboExp.BoundText
        UserCode.Value = mskUserCode.Text
        Password.Value = mskPassword.Text

        OK = GDataGDGlobal_definst.GD.FindCompany(GGlobal.UI.CompanyCode, GGlobal.UI.Company)
        If OK Then
            OK = GDataGDGlobal_definst.GD.Connect(GGlobal.UI.CompanyCode, UserCode, Password, True, GGlobal.UI.Cashier, CashDesk)
        End If

        If OK Then
            OK = GGlobal.UI.Cashier.Allow("SDeviceConfiguration")
        End If

        If Not OK Then
            Call GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, False, "")
        Else
            ' A cashier who may view but not update device configuration gets in as a read-only
            ' user.
            If GGlobal.UI.Cashier.Allow("SDeviceConfigurationUpd") Then
                GGlobal.ReadOnlyUser = False
            Else
                GGlobal.ReadOnlyUser = True
            End If
            mContinue = True
            Me.Cursor = Cursors.WaitCursor
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' With a single company the combo is already filled and locked, so focus goes straight to the
    ''' user code; focus errors are ignored.
    ''' </summary>
    Private Sub frmConnect_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        On Error Resume Next

        If GDataGDGlobal_definst.GD.NumberOfCompany = 1 Then
            mskUserCode.Focus()
        Else
            GComboExp.Focus()
        End If
    End Sub

    Private Sub LoadCombo()
        Dim SQLString As String

        ' CCode is trimmed so the bound value carries no padding, while CodeLabel shows the code
        ' and the name separated by a space.
        SQLString = " SELECT LTRIM(rtrim(Code)) AS CCode,Code+' '+Name AS CodeLabel"
        SQLString = SQLString & " FROM Company "
        SQLString = SQLString & " ORDER BY Code,Name"

        GComboExp.DSN = GDataGDGlobal_definst.GD.DSN
        GComboExp.SQL = SQLString
        GComboExp.BoundColumn = "CCode"
        GComboExp.ListField = "CodeLabel"
    End Sub

    Private Sub frmConnect_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        mContinue = False

        Me.Text = GGPLApplication_definst.GetApplicationTitle(GPLApplication.ApplicationEnum.ApplicationProcessManagement)
        Me.Icon = GGPLApplication_definst.GetApplicationIcon(GPLApplication.ApplicationEnum.ApplicationProcessManagement)

        Call LoadMessage()

        Call LoadCombo()

        ' With only one company it is preselected and the combo disabled, so the user cannot pick
        ' another.
        If GDataGDGlobal_definst.GD.NumberOfCompany = 1 Then
            GComboExp.BoundText = GDataGDGlobal_definst.GD.CompanyCode.Value
            GComboExp.GEnabled = False
        End If
    End Sub

    Private Sub frmConnect_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        ' Closing through Cancel or the window's close box leaves mContinue False, so the caller
        ' sees Cancel.
        Me.DialogResult = IIf(mContinue, System.Windows.Forms.DialogResult.OK, System.Windows.Forms.DialogResult.Cancel)
    End Sub

    Private Sub LoadMessage()
        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCancel)
        fraUser.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELfraUser)
        lblUserCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUIdentification)
        lblPassword.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELlblPassword)
        lblCompany.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ElblCompany)
    End Sub

End Class

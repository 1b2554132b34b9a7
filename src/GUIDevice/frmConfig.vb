Option Strict Off
Option Explicit On

Imports GDeclaration
Imports GUI.GDeclaration
Imports GUI.GConst
''' <summary>
''' Dialog for the logo picture path and the return-list switch. Only cashiers with the
''' configuration update permission can save, and only changed values are written.
''' </summary>
Friend Class frmConfig
	Inherits System.Windows.Forms.Form
	
	'------------------------------------------------------------------------------
	'Name:                  Configuration.frm
	'
	'Description:           This file handles device configuration window for a TopCombo.
	'                       In a PCTrans environment for instance, one terminal may
	'                       be used as a Reader. Whether the terminal is used for
	'                       this purpose is setup in this dialog box
	'
	'Last Update: 05/20/1999
	'
	'Modified : 02/03/1998
	' Button Description for tabbing according to internationalisation.
	'------------------------------------------------------------------------------
	
	Private Const MyDomain As GDeclaration.EUIDeviceDomain = GDeclaration.EUIDeviceDomain.EUIDDConfig
	
	Private MyForm As New GUI.GForm
	Public Modify As Boolean '05/07/1999
	Public Cal As Boolean 'Call =quit 05/20/1999
	
	''' <summary>
	''' These values are passed to FindMessage as message numbers in the configuration domain, so
	''' changing one shows a different text.
	''' </summary>
	Private Enum ELabel
		ETitle
		Echkreturnlist = 3
		Elbllogo
		Edt = 6
		EPicture = 8
	End Enum
	
	Private dt As String
	Private bComponentsLoaded As Boolean ' Flag for GUI Action coming from code instead of user 14/04/1999
	Private Sub chkReturnList_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkReturnList.CheckStateChanged
		
		' ----------------------------------------------------------------
		' SUB:    chkReturnList_CheckStateChanged
		' DESC:   Called whenever the check state of the control changes
		'         either from the Form_Load event or by user interaction
		' EVENT:  User Defined
		' OUT:    Message to status bar
		' MODIF:  14/04/1999
		'         Added check if changes were coming from the code instead of clearly asked by the User
		' ----------------------------------------------------------------
		If Not bComponentsLoaded Then Exit Sub
		Modify = True
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' Cal marks a close asked for by Cancel or Escape, so only that path asks before changes
		' are dropped. A close after OK or from the title bar does not ask.
		Cal = True
		Me.Close()
	End Sub
	
	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIDevice_Configuration.htm")
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim ans As GBasic.GBString
		Dim dtFrom As New GBasic.GBDate
		Dim dtTo As New GBasic.GBDate
		Dim ok As Boolean
		
		ans = New GBasic.GBString
		ok = True
		If Modify Then
			GGlobal.MDIMainWindow.Cursor = System.Windows.Forms.Cursors.WaitCursor
			ok = GGlobal.Config.WriteString("Parameters", "Picture", Me.mskLogo.Text)
			If Me.chkReturnList.CheckState = System.Windows.Forms.CheckState.Checked Then
				' Each write runs only if the previous one succeeded. The picture may already be
				' saved when the return-list write fails.
				If ok Then ok = GGlobal.Config.WriteString("Parameters", "ReturnList", CStr(1))
			Else
				If ok Then ok = GGlobal.Config.WriteString("Parameters", "ReturnList", CStr(0))
			End If
			' The running settings change only when every write succeeded; otherwise the dialog
			' stays open and shows the error.
			If ok Then
				GGlobal.UI.ReturnList = (Me.chkReturnList.CheckState = System.Windows.Forms.CheckState.Checked)
				
				GGlobal.UI.PictureName = Trim(Me.mskLogo.Text)
				If Not GGlobal.UI.Cashier.IsAdmin Then
					Dim prevImage As System.Drawing.Image = GGlobal.MDIMainWindow.BackgroundImage
					If GGlobal.UI.PictureName <> "" Then
						Try
							' A file that cannot be loaded as an image clears the background
							' instead of raising an error, and the dialog still closes.
							GGlobal.MDIMainWindow.BackgroundImage = System.Drawing.Image.FromFile(GGlobal.UI.PictureName)
						Catch ex As Exception
							GGlobal.MDIMainWindow.BackgroundImage = Nothing
						End Try
					Else
						GGlobal.MDIMainWindow.BackgroundImage = Nothing
					End If
					If Not prevImage Is Nothing Then prevImage.Dispose()
				End If
			End If
		End If
		' Runs even when nothing was modified, so the main window never keeps the wait cursor.
		GGlobal.MDIMainWindow.Cursor = System.Windows.Forms.Cursors.Default
		If ok Then
			Me.Close()
		Else
			GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "")
		End If
	End Sub
	
	
	
	
	Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSearch.Click
		GUI.GGUI.PicBrowser(Me.mskLogo.Text)
	End Sub
	
	Private Sub frmConfig_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		On Error Resume Next
		Me.chkReturnList.Focus()
	End Sub
	
	Private Sub frmConfig_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		bComponentsLoaded = True
		Dim ok As Boolean
		ok = True
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		MyForm.Frm = Me
		MyForm.CenterScreen()
		' ----------------------------------------------
		If GGlobal.UI.ReturnList Then Me.chkReturnList.CheckState = System.Windows.Forms.CheckState.Checked Else Me.chkReturnList.CheckState = System.Windows.Forms.CheckState.Unchecked
		Me.mskLogo.Text = GGlobal.UI.PictureName
		' ----------------------------------------------
		LoadMessage()
		' Must follow the control setup above, otherwise the dialog opens already marked as
		' modified.
		Modify = False
		Cal = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		UpdateContext()
	End Sub
	
	Private Sub frmConfig_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		'------------------------------------------------ 05/20/1999
		If Modify And Cal And GGlobal.UI.Cashier.Allow("SGDConfigurationUpd") Then
			If GUI.GMessageBox.Display(ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
				e.Cancel = True
				' Cal is cleared so the dialog can still close from the title bar without asking
				' again.
				Cal = False
				Exit Sub
			End If
		End If
	End Sub
	
	'Charging message in the current language
	Private Sub LoadMessage()
		Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ETitle)
		cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCancel)
		cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUOK)
		cmdSearch.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUBrowse) & " ..."
		lblLogo.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.Elbllogo)
		chkReturnList.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.Echkreturnlist)
		dt = GGlobal.MMessage.FindMessage(MyDomain, ELabel.Edt)
		cmdHelp.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUHelp)
	End Sub
	
	'In order to change the status of items
	Private Sub UpdateContext()
		If GGlobal.UI.Cashier.Allow("SGDConfigurationUpd") Then
			cmdOK.Enabled = True
		Else
			cmdOK.Enabled = False
		End If
	End Sub
	
	Private Sub mskLogo_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLogo.TextChanged
		
		' ----------------------------------------------------------------
		' SUB:    mskLogo_TextChanged
		' DESC:   Called whenever the text of the control changes
		'         either from the Form_Load event or by user interaction
		' EVENT:  User Defined
		' MODIF:  14/04/1999
		'         Added check if changes were coming from the code instead of clearly asked by the User
		' ----------------------------------------------------------------
		If Not bComponentsLoaded Then Exit Sub
		Modify = True
	End Sub
End Class

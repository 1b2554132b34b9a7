' Edits the fiscal device settings kept on the global device object. Load copies the current
' parameters into the controls, and each edit sets Modify and re-runs UpdateContext, which
' validates the fields and enables or disables the buttons. OK builds new parameters from the
' trimmed text, saves them and closes the form. Closing with unsaved edits asks for confirmation
' unless the user is read-only.
Imports GDevice
Imports TorvoZo.FiscalDevices

Partial Public Class frmFiscalDevice
       'note DO NOT change the index of these labels, these numbers are used into Rsx.DAC
       Private Enum ELabel
           Title = 0
           chkEnabled = 1
           txtCommunicationChannel = 2
           txtDeviceId = 3
           cmdServiceDialog = 4
       End Enum

	''' <summary>
	''' Looks up the label text by the enum member's integer value within this form's message
	''' domain.
	''' </summary>
	Private Shared Function FindMsg(ByVal num As ELabel) As String
		Return GGlobal.MMessage.FindMessage(EUIDeviceDomain.EUIDfrmFiscalDevice, CInt(num))
	End Function

	''' <summary>
	''' Set by every edit handler and cleared after loading and after saving; FormClosing reads it
	''' to decide whether to ask before closing.
	''' </summary>
	Dim Modify As Boolean

	Private Sub frmFiscalDevice_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
		LoadMessages()

		With GDeviceGDevGlobal_definst.GDev.FiscalDevice
			chkEnabled.Enabled = .IsAvailable
			' When the device is not available, the checkbox is unchecked and cannot be changed,
			' whatever the stored Enabled flag says.
			chkEnabled.Checked = .IsAvailable And .Params.Enabled
			txtCommunicationChannel.Text = .Params.CommunicationChannel
			txtDeviceId.Text = .Params.DeviceId
		End With
		' Filling the controls above fires the change handlers, which set Modify, so it is reset
		' here to make a freshly opened form count as unchanged.
		Modify = False
		' UpdateContext returns early for read-only users, so the service button's state is set
		' here instead.
		If GGlobal.ReadOnlyUser Then
			cmdOK.Enabled = False
			cmdServiceDialog.Enabled = chkEnabled.Checked
			txtDeviceId.Enabled = False
			txtCommunicationChannel.Enabled = False
		End If
		UpdateContext()
	End Sub

	Private Sub LoadMessages()
		Text = FindMsg(ELabel.Title)
           cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
           cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)

           chkEnabled.Text = FindMsg(ELabel.chkEnabled)
           lblCommunicationChannel.Text = FindMsg(ELabel.txtCommunicationChannel)
           lblDeviceId.Text = FindMsg(ELabel.txtDeviceId)
           cmdServiceDialog.Text = FindMsg(ELabel.cmdServiceDialog)
       End Sub

       Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
           GDeviceGDevGlobal_definst.GDev.FiscalDevice.Params = GetData()
           GDeviceGDevGlobal_definst.GDev.Save()
           Modify = False
           Me.Close()
       End Sub

       Private Function GetData() As GDevice.GFiscalDeviceParams
           Dim params As New GDevice.GFiscalDeviceParams

           params.Enabled = chkEnabled.Checked
           ' Trimmed so that a value made only of spaces is stored as empty, which matches the
           ' blank check in UpdateContext.
           params.DeviceId = txtDeviceId.Text.Trim
           params.CommunicationChannel = txtCommunicationChannel.Text.Trim

           Return params
       End Function

	Private Sub UpdateContext()
		If GGlobal.ReadOnlyUser Then
			Return
		End If
		dim v as Boolean
           Dim enableCh As Boolean = chkEnabled.Checked
           ' v starts True, so a disabled device leaves OK enabled. For example, with the device
           ' enabled, channel "COM1" and device id "  ", v becomes False and both OK and the
           ' service button are disabled.
           v = True
		fraFiscalDevice.Enabled = enableCh
		If enableCh Then
			v = v And GUIGUIGlobal_definst.GU.IsFieldValid(txtCommunicationChannel.Text.Trim <> "", lblCommunicationChannel)
			v = v And GUIGUIGlobal_definst.GU.IsFieldValid(txtDeviceId.Text.Trim <> "", lblDeviceId)

               cmdServiceDialog.Enabled = v
           Else
               ' Passing True clears any invalid marking left on the labels while the device is
               ' disabled.
               GUIGUIGlobal_definst.GU.IsFieldValid(True, lblCommunicationChannel)
               GUIGUIGlobal_definst.GU.IsFieldValid(True, lblDeviceId)
           End If
           cmdOK.Enabled = Not chkEnabled.Checked Or v

	End Sub

	Private Sub frmCashDrawer_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
		If Modify And Not GGlobal.ReadOnlyUser Then
               ' Answering No cancels the close and keeps the unsaved edits open.
               If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then e.Cancel = True

           End If

       End Sub

       Private Sub chkEnabled_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkEnabled.CheckedChanged
           Modify = True
           UpdateContext()
       End Sub

       Private Sub txtCommunicationChannel_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtCommunicationChannel.TextChanged
           Modify = True
           UpdateContext()
       End Sub

       Private Sub txtDeviceId_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtDeviceId.TextChanged
           Modify = True
           UpdateContext()
       End Sub

       Private Sub cmdServiceDialog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdServiceDialog.Click
           If Not chkEnabled.Checked Then
               Return
           End If

           Dim sl As ServiceLevel

           ' Administrator cashiers open the adapter's service dialog at Administrator level and
           ' everyone else at Service level.
           If (GGlobal.UI.Cashier.IsAdmin()) Then
               sl = ServiceLevel.Administrator
           Else
               sl = ServiceLevel.Service
           End If

           GDeviceGDevGlobal_definst.GDev.FiscalDevice.Adapter.StartServiceDialog(Handle, sl)
       End Sub

   End Class

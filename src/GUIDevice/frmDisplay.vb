' Settings dialog for the single display device. Load fills the captions, the serial port list and
' the type combo, reads the current display through FindDisplay, and only then sets bFormLoaded so
' the change handlers stop ignoring events. Edits set Modify, and OK hands a GDisplay built by
' GetDisplay to GDev before closing. The Closing handler then either asks to discard or calls
' Save, and can cancel the close. Test keeps one driver across clicks, and Closed disposes it.
Option Strict Off
Option Explicit On

Imports GDeclaration = GDevice.GDeclaration
Imports GGlobal = GUIDevice.GGlobal
Imports System.Drawing.Printing
Imports System.IO.Ports
Imports Microsoft.VisualBasic.Compatibility

Friend Class frmDisplay
	Inherits System.Windows.Forms.Form

    Private Const MyDomain As GDeclaration.EUIDeviceDomain = GDeclaration.EUIDeviceDomain.EUIDisplay
    Private Const MAXSERIAL As Short = 10

    ''' <summary>
    ''' Message indexes passed with MyDomain to FindMessage in LoadMessage.
    ''' </summary>
    Private Enum ELabel As Integer
        ETitle = 0
        EchkDisplay = 1
        ElblType = 2
        ElblPort = 3
        ElblMess = 4
    End Enum

    Dim Modify As Boolean
    ''' <summary>
    ''' Starts True so any close other than OK (Cancel button or window close) counts as a cancel in
    ''' Closing; only cmdOK_Click clears it.
    ''' </summary>
    Dim UserChooseCancel As Boolean = True
    Dim bFormLoaded As Boolean

    Private _displayDriver As GDevice.GDisplayDriver = Nothing

#Region "Evènements divers"
	Private Sub chkDisplay_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDisplay.CheckStateChanged
        If bFormLoaded = False Then Exit Sub
        UpdateContext()
        Modify = True
	End Sub

    ''' <summary>
    ''' Read-only users return at once, so the cmdOK disable from Load is never undone here. A port
    ''' is required only while the display is checked: checked with an empty port gives
    ''' IsFieldValid(False, lblPort), which disables both Test and OK.
    ''' </summary>
    Private Sub UpdateContext()

        If (GGlobal.ReadOnlyUser) Then Return

        Dim bEnable As Boolean = chkDisplay.Checked
        fraDisplay.Enabled = bEnable
        lblType.Enabled = bEnable
        lblPort.Enabled = bEnable
        cmbType.GEnabled = bEnable
        cmbPort.Enabled = bEnable
        txtMessage.Enabled = bEnable

        Dim bIsPortConfigOK As Boolean = True
        If cmbPort.Enabled Then
            bIsPortConfigOK = bIsPortConfigOK And GUIGUIGlobal_definst.GU.IsFieldValid(cmbPort.Text <> "", lblPort)
        Else
            ' With the port disabled, lblPort is passed True so it is shown as valid whatever the
            ' port text is.
            GUIGUIGlobal_definst.GU.IsFieldValid(True, lblPort)
        End If

        cmdTest.Enabled = bIsPortConfigOK
        cmdOK.Enabled = bIsPortConfigOK
    End Sub

	''' <summary>
	''' Unlike the checkbox and port handlers this one has no bFormLoaded guard, so assignments made
	''' during Load also set Modify, which is why Load clears Modify last.
	''' </summary>
	Private Sub cmbType_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbType.Change
		Modify = True
	End Sub

    Private Sub cmbPort_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPort.SelectedIndexChanged
        If bFormLoaded = False Then Exit Sub
        Modify = True
        UpdateContext()
    End Sub

    Private Sub txtMessage_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMessage.TextChanged
        Modify = True
    End Sub

#End Region


    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		Call MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIDevice_Display.htm")
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		' Only GDev's in-memory display is replaced here; Closing calls Save, because
		' UserChooseCancel is now False and no prompt is shown.
		Call GDeviceGDevGlobal_definst.GDev.AddNewDisplay(GetDisplay)
        UserChooseCancel = False
        Me.Close()
	End Sub

    ''' <summary>
    ''' Used by both OK and Test. CByte fails on a non-numeric BoundText, so Load forces a default
    ''' type; the label is looked up from the same code.
    ''' </summary>
    Private Function GetDisplay() As GDevice.GDisplay
        Dim diFisDevice As New GDevice.GDisplay
        diFisDevice.ExistDisplay = (chkDisplay.CheckState = CheckState.Checked)
        diFisDevice.Param = cmbPort.Text
        diFisDevice.DisplayType.Code = CByte(cmbType.BoundText)
        diFisDevice.DisplayType.Label.Value = GDeviceGDevGlobal_definst.GDev.GetDisplayTypeLabel(cmbType.BoundText)
        diFisDevice.Message = txtMessage.Text
        Return diFisDevice
    End Function

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

	Private Sub LoadMessage()
        Me.Text = MMessage.FindMessage(MyDomain, ELabel.ETitle)
        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        chkDisplay.Text = MMessage.FindMessage(MyDomain, ELabel.EchkDisplay)
        lblType.Text = MMessage.FindMessage(MyDomain, ELabel.ElblType)
        lblPort.Text = MMessage.FindMessage(MyDomain, ELabel.ElblPort)
        lblMessage.Text = MMessage.FindMessage(MyDomain, ELabel.ElblMess)
        cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
    End Sub

	''' <summary>
	''' Captions, port list and combo source are set before the stored values are applied, so the
	''' port and type assignments have items to match.
	''' </summary>
	Private Sub frmDisplay_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim lpFis As New GDevice.GDisplay

        LoadMessage()
        GGlobal.LoadSerialCom(cmbPort)
        loadTypes()

        Call GDeviceGDevGlobal_definst.GDev.FindDisplay(lpFis)

        chkDisplay.Checked = lpFis.ExistDisplay
        cmbType.BoundText = CType(lpFis.DisplayType.Code, String)
        ' Falls back to type "1" when the stored code leaves the combo without a bound value.
        If (cmbType.BoundText = "") Then cmbType.BoundText = "1"
        txtMessage.Text = lpFis.Message

        ' The stored port may not be a valid choice for the combo, so an error from this
        ' assignment is ignored.
        On Error Resume Next
        cmbPort.Text = lpFis.Param
        On Error GoTo 0

        bFormLoaded = True

        'Initialisation pour le mode consultation
        If (GGlobal.ReadOnlyUser = True) Then
            cmdOK.Enabled = False
        End If

        UpdateContext()

		Modify = False
	End Sub

    ''' <summary>
    ''' With changes and a cancel-style close, the prompt decides: answering No keeps the form open,
    ''' and any other answer closes without saving. Otherwise Save runs; if it fails, the error is
    ''' shown, the close is cancelled, and UserChooseCancel is reset so a later close prompts again.
    ''' </summary>
    Private Sub frmDisplay_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim bAskSave As Boolean = True

        If Modify = True And GGlobal.ReadOnlyUser = False Then
            If UserChooseCancel = True Then
                bAskSave = (GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No)
                If bAskSave = True Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
            If bAskSave = True Then
                bAskSave = GDeviceGDevGlobal_definst.GDev.Save()
                If Not bAskSave Then
                    GUI.GErrorMessage.Display(GDeviceGDevGlobal_definst.GDev.Error, True, "")
                    UserChooseCancel = True
                    e.Cancel = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Releases the driver opened by Test and the type combo's connection.
    ''' </summary>
    Private Sub frmDisplay_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If Not _displayDriver Is Nothing Then
            _displayDriver.Dispose()
            _displayDriver = Nothing
        End If

        cmbType.GConnectClose()
    End Sub

    Private Sub loadTypes()
        cmbType.Language = GBasicGBGlobal_definst.GB.Language
        ' The combo reads its types from the message database under the G7 path.
        cmbType.DatabaseName = GBasicGBGlobal_definst.GB.G7Path & "\" & GDeviceGDevGlobal_definst.GDev.PathMessage
        cmbType.Domain = GDeclaration.EUIDeviceDomain.EUIDisplay
    End Sub


    ''' <summary>
    ''' The driver is reused between clicks while the port is unchanged, even if the type changed.
    ''' On a new port it is rebuilt. A failed Init disposes it so the next click retries, and a
    ''' successful test shows the current date and the message.
    ''' </summary>
    Private Sub cmdTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTest.Click
        Dim display As GDevice.GDisplay = GetDisplay()
        Dim strDisplayName As String = cmbType.GetSelectedLabel() + " - " + cmbPort.Text()

        If (Not _displayDriver Is Nothing) AndAlso (_displayDriver.m_Display.Param <> display.Param) Then
            _displayDriver.Dispose()
            _displayDriver = Nothing
        End If

        If (_displayDriver Is Nothing) Then
            _displayDriver = GDriverFactory.GDisplayFactory.CreateDisplayDriver(display)

            If _displayDriver.Init() = False Then
                MessageBox.Show(GBasicGBGlobal_definst.GB.Error.ToString(), strDisplayName)
                _displayDriver.Dispose()
                _displayDriver = Nothing
                Return
            End If
        End If

        If _displayDriver.Display(Date.Now.ToString(), display.Message) = False Then
            MessageBox.Show(GBasicGBGlobal_definst.GB.Error.ToString(), strDisplayName)
        End If

    End Sub
End Class

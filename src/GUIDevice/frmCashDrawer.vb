' Lets the user configure the cash drawer: whether it is used, which installed printer drives it,
' and the pulse length. Load copies the shared GDevice.GCashDrawer.CashDrawer settings into the
' controls. GetData builds a fresh settings object from the controls for both testing and saving.
' OK replaces the shared object and saves it. The Modify flag, set by the change handlers, lets
' FormClosing ask before unsaved edits are thrown away.
Imports GUI.GDeclaration
Imports GDevice.GDeclaration

Public Class frmCashDrawer

    Private Enum ELabel
        Title
        chkUseCashDrawer
        lblPrinter
        lblPulse
        cmdTestDrawer

    End Enum
    Private Shared Function FindMsg(ByVal num As ELabel) As String
        Return MMessage.FindMessage(EUIDeviceDomain.EUIDfrmCashDrawer, num)
    End Function

    Private Modify As Boolean

    Private Sub frmCashDrawer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadMessages()

        ' Printer
        Dim sPrinter As String
        For Each sPrinter In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            cmbPrinter.Items.Add(sPrinter)
        Next sPrinter

        ' Current config
        With GDevice.GCashDrawer.CashDrawer
            chkUseCashDrawer.Checked = .UseCashDrawer
            updPulse.Value = .PulseLength
            Try
                ' Any exception from selecting the saved printer is swallowed, so the dialog still
                ' opens.
                cmbPrinter.SelectedItem = .PrinterName
            Catch
            End Try
        End With

        ' Filling the controls above fires their change handlers, which set Modify, so it is reset
        ' here to mark the form as unedited.
        Modify = False
        ' Read-only users keep OK disabled, because UpdateContext returns early for them and never
        ' enables it again.
        If ReadOnlyUser Then
            cmdOK.Enabled = False
        End If
        UpdateContext()
    End Sub
    Private Sub LoadMessages()
        Text = FindMsg(ELabel.Title)
        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCancel)

        chkUseCashDrawer.Text = FindMsg(ELabel.chkUseCashDrawer)
        lblPrinter.Text = FindMsg(ELabel.lblPrinter)
        lblPulse.Text = FindMsg(ELabel.lblPulse)
        cmdTestDrawer.Text = FindMsg(ELabel.cmdTestDrawer)

    End Sub
    Private Sub cmdTestDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTestDrawer.Click
        ' The test uses the settings currently on screen, not the saved ones.
        If Not GetData.OpenCashDrawer Then
            GUI.GErrorMessage.Display(GDeviceGDevGlobal_definst.GDev.Error, True, "")
        End If

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        GDevice.GCashDrawer.CashDrawer = GetData()
        ' Modify is cleared before Close so FormClosing does not ask for confirmation after a
        ' save.
        GDeviceGDevGlobal_definst.GDev.Save()
        Modify = False
        Close()

    End Sub
    Private Function GetData() As GDevice.GCashDrawer
        Dim NewCashDrawer As New GDevice.GCashDrawer

        With NewCashDrawer
            .UseCashDrawer = chkUseCashDrawer.Checked
            ' Text is used rather than SelectedItem, so whatever the combo displays is stored.
            .PrinterName = cmbPrinter.Text
            .PulseLength = CType(updPulse.Value, Short)
        End With

        Return NewCashDrawer
    End Function

    Private Sub chkUseCashDrawer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseCashDrawer.CheckedChanged
        Modify = True
        UpdateContext()
    End Sub
    Private Sub cmbPrinter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPrinter.SelectedIndexChanged
        Modify = True
        UpdateContext()
    End Sub
    ''' <summary>
    ''' Pulse length does not affect which controls are enabled, so UpdateContext is not called
    ''' here.
    ''' </summary>
    Private Sub updPulse_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles updPulse.ValueChanged
        Modify = True

    End Sub
    Private Sub UpdateContext()
        If ReadOnlyUser Then Exit Sub

        Dim UseIt As Boolean = chkUseCashDrawer.Checked
        fraCashDrawer.Enabled = UseIt
        cmdTestDrawer.Enabled = UseIt And (cmbPrinter.SelectedIndex >= 0)
        ' Comparison binds tighter than Or. Unchecked enables OK whatever the printer. Checked
        ' with no selection (index -1) disables it.
        cmdOK.Enabled = chkUseCashDrawer.Checked = False Or cmbPrinter.SelectedIndex >= 0
    End Sub

    Private Sub frmCashDrawer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Modify And Not ReadOnlyUser Then
            ' Answering No cancels the close and keeps the edits on screen.
            If GUI.GMessageBox.Display(ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub
End Class

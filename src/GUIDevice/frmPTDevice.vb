Option Strict Off
Option Explicit On

''' <summary>
''' Payment terminal: terminal plug-in and connection (port or address); Test runs a debit through
''' PaymentTerminalTest, OK stores the terminal and saves GDevice.ini.
''' </summary>
Friend Class frmPTDevice
    Inherits System.Windows.Forms.Form

    Private Const MyDomain As GDeclaration.EUIDeviceDomain = GDeclaration.EUIDeviceDomain.EUIPTDevice

    Private Enum ELabel
        ETitle = 1
        ElblType
        ElblParam
        EcmdTest
        ElblAmount
    End Enum

    Private lblType As New Label
    Private cmbType As New ComboBox
    Private lblParam As New Label
    Private txtParam As New TextBox
    Private lblAmount As New Label
    Private txtAmount As New TextBox
    Private WithEvents cmdTest As New Button
    Private WithEvents cmdOK As New Button
    Private WithEvents cmdCancel As New Button

    Public Sub New()
        MyBase.New()
        lblType.SetBounds(8, 11, 110, 16)
        cmbType.SetBounds(120, 8, 240, 21)
        cmbType.DropDownStyle = ComboBoxStyle.DropDownList
        lblParam.SetBounds(8, 40, 110, 16)
        txtParam.SetBounds(120, 37, 240, 20)
        lblAmount.SetBounds(8, 69, 110, 16)
        txtAmount.SetBounds(120, 66, 100, 20)
        txtAmount.Text = "1"
        cmdTest.SetBounds(226, 64, 134, 25)
        cmdOK.SetBounds(204, 100, 75, 25)
        cmdCancel.SetBounds(285, 100, 75, 25)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(368, 133)
        AcceptButton = cmdOK
        CancelButton = cmdCancel
        Controls.AddRange(New Control() {lblType, cmbType, lblParam, txtParam, lblAmount, txtAmount, cmdTest, cmdOK, cmdCancel})
    End Sub

    Private Sub frmPTDevice_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Text = GGlobal.MMessage.FindMessage(MyDomain, CInt(ELabel.ETitle))
        lblType.Text = GGlobal.MMessage.FindMessage(MyDomain, CInt(ELabel.ElblType))
        lblParam.Text = GGlobal.MMessage.FindMessage(MyDomain, CInt(ELabel.ElblParam))
        lblAmount.Text = GGlobal.MMessage.FindMessage(MyDomain, CInt(ELabel.ElblAmount))
        cmdTest.Text = GGlobal.MMessage.FindMessage(MyDomain, CInt(ELabel.EcmdTest))
        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)

        Dim PT As GDevice.GPT = GDevice.GPT.FindPT()
        For Each Plugin As GDevice.GPaymentTerminal In GDevice.GPaymentTerminal.AllPlugins
            cmbType.Items.Add(Plugin.Name)
            If Plugin.Id = PT.PTCode Then cmbType.SelectedIndex = cmbType.Items.Count - 1
        Next
        txtParam.Text = PT.Param
        cmdOK.Enabled = Not GGlobal.ReadOnlyUser
    End Sub

    Private Function GetPT() As GDevice.GPT
        Dim PT As GDevice.GPT = GDevice.GPT.FindPT()
        If cmbType.SelectedIndex >= 0 Then PT.PTCode = GDevice.GPaymentTerminal.AllPlugins(cmbType.SelectedIndex).Id
        PT.Param = txtParam.Text
        Return PT
    End Function

    Private Sub cmdTest_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdTest.Click
        Try
            Using Test As New PaymentTerminalTest(GetPT())
                Test.TestPayment(CDec(Val(txtAmount.Text)))
            End Using
            MessageBox.Show("OK", Text)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Text)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        GDevice.GPT.SavePT(GetPT())
        GDeviceGDevGlobal_definst.GDev.Save()
        Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

End Class

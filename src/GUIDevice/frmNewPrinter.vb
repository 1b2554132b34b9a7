Option Strict Off
Option Explicit On

''' <summary>
''' New printer: the user picks the printer type; OK hands a new mdiPrinter of that type to GGlobal
''' for display as an MDI child. Cancel leaves GGlobal's action as it is, so the list comes back.
''' </summary>
Friend Class frmNewPrinter
    Inherits System.Windows.Forms.Form

    Private Const MyDomain As GDeclaration.EUIDeviceDomain = GDeclaration.EUIDeviceDomain.EUIDDPrinterNew

    Private Enum ELabel
        ETitle = 1
        ElblType
    End Enum

    Private lblType As New Label
    Private WithEvents lstType As New ListBox
    Private WithEvents cmdOK As New Button
    Private WithEvents cmdCancel As New Button
    Private PrinterTypes As GDevice.GPrinterType()

    Public Sub New()
        MyBase.New()
        lblType.SetBounds(8, 8, 280, 16)
        lstType.SetBounds(8, 28, 280, 220)
        cmdOK.SetBounds(132, 256, 75, 25)
        cmdCancel.SetBounds(213, 256, 75, 25)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(296, 289)
        AcceptButton = cmdOK
        CancelButton = cmdCancel
        Controls.AddRange(New Control() {lblType, lstType, cmdOK, cmdCancel})
    End Sub

    Private Sub frmNewPrinter_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Text = GGlobal.MMessage.FindMessage(MyDomain, CInt(ELabel.ETitle))
        lblType.Text = GGlobal.MMessage.FindMessage(MyDomain, CInt(ELabel.ElblType))
        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        PrinterTypes = GDevice.GPrinterType.GetAllPrinterTypes(True)
        For Each PType As GDevice.GPrinterType In PrinterTypes
            lstType.Items.Add(PType.Label)
        Next
        If lstType.Items.Count > 0 Then lstType.SelectedIndex = 0
        cmdOK.Enabled = Not GGlobal.ReadOnlyUser And lstType.Items.Count > 0
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        If lstType.SelectedIndex < 0 Then Exit Sub
        Dim PrinterBox As New mdiPrinter
        PrinterBox.Create = True
        PrinterBox.PrinterType = PrinterTypes(lstType.SelectedIndex)
        GGlobal.FormToShow = PrinterBox
        GGlobal.ShowAction = GGlobal.EShowAction.EShowMdi
        Close()
    End Sub

    Private Sub lstType_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstType.DoubleClick
        If cmdOK.Enabled Then cmdOK.PerformClick()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

End Class

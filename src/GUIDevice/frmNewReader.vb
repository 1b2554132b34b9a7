Option Strict Off
Option Explicit On

''' <summary>
''' New reader: the user picks the reader type; OK hands a new mdiReader of that type to GGlobal
''' for display as an MDI child. Cancel leaves GGlobal's action as it is, so the list comes back.
''' </summary>
Friend Class frmNewReader
    Inherits System.Windows.Forms.Form

    Private Const MyDomain As GDeclaration.EUIDeviceDomain = GDeclaration.EUIDeviceDomain.EUIDDReaderNew

    Private Enum ELabel
        ETitle = 1
        ElblType
    End Enum

    Private lblType As New Label
    Private WithEvents lstType As New ListBox
    Private WithEvents cmdOK As New Button
    Private WithEvents cmdCancel As New Button
    Private ReaderTypes As New List(Of GDevice.GReaderType)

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

    Private Sub frmNewReader_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Text = GGlobal.MMessage.FindMessage(MyDomain, CInt(ELabel.ETitle))
        lblType.Text = GGlobal.MMessage.FindMessage(MyDomain, CInt(ELabel.ElblType))
        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        For Each RType As GDevice.GDeclaration.EReaderType In [Enum].GetValues(GetType(GDevice.GDeclaration.EReaderType))
            Dim RT As GDevice.GReaderType = GDevice.GReaderType.GetKnownReaderType(RType)
            If RT IsNot Nothing Then
                ReaderTypes.Add(RT)
                lstType.Items.Add(RT.Label)
            End If
        Next
        If lstType.Items.Count > 0 Then lstType.SelectedIndex = 0
        cmdOK.Enabled = Not GGlobal.ReadOnlyUser And lstType.Items.Count > 0
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        If lstType.SelectedIndex < 0 Then Exit Sub
        mdiReader.ShowNew(ReaderTypes(lstType.SelectedIndex))
        Close()
    End Sub

    Private Sub lstType_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstType.DoubleClick
        If cmdOK.Enabled Then cmdOK.PerformClick()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

End Class

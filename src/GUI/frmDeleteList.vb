''' <summary>
''' Shows the objects that use the object about to be deleted (lst). OK (enabled when
''' DeleteList.EnableDelete) confirms the deletion and gives DialogResult OK; the check box, shown
''' when DeleteList.ShowCheckBox, writes its state back into DeleteList.Checked.
''' </summary>
Friend Class frmDeleteList
    Inherits System.Windows.Forms.Form

    Private Enum ELabel
        ETitle = 0
        EUsedBy = 1
    End Enum

    Public DeleteList As GDeleteList

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub frmDeleteList_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Text = GlobMMessage.FindMessage(GDeclaration.EGUIDomain.EGUIDDeleteList, ELabel.ETitle)
        lblUsedBy.Text = Trim(DeleteList.ObjectCode & " " & GlobMMessage.FindMessage(GDeclaration.EGUIDomain.EGUIDDeleteList, ELabel.EUsedBy))
        cmdOK.Text = GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUCancel)
        cmdOK.Enabled = DeleteList.EnableDelete
        chkOption.Visible = DeleteList.ShowCheckBox
        chkOption.Text = DeleteList.CheckBoxlabel
        chkOption.Checked = DeleteList.Checked
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        DeleteList.Checked = chkOption.Checked
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub
End Class

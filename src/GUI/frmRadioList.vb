''' <summary>
''' Asks for one choice among several, shown as radio buttons; choice is the index of the one
''' checked when the dialog closes.
''' </summary>
Friend Class frmRadioList
    Inherits System.Windows.Forms.Form

    Public choice As Integer

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' One radio button per possible choice, the default one checked.
    ''' </summary>
    Public Sub Init(ByVal possibleChoices As List(Of String), ByVal Title As String, ByVal Icon As Icon, ByVal defaultChoice As Integer)
        Text = Title
        If Icon IsNot Nothing Then Me.Icon = Icon
        cmdOK.Text = GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUCancel)
        For i As Integer = 0 To possibleChoices.Count - 1
            Dim opt As New RadioButton
            opt.Text = possibleChoices(i)
            opt.AutoSize = True
            opt.Tag = i
            opt.Checked = (i = defaultChoice)
            AddHandler opt.CheckedChanged, AddressOf opt_CheckedChanged
            pnlChoices.Controls.Add(opt)
        Next
        choice = defaultChoice
    End Sub

    Private Sub opt_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim opt As RadioButton = CType(sender, RadioButton)
        If opt.Checked Then choice = CInt(opt.Tag)
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub
End Class

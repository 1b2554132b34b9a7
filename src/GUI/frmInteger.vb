''' <summary>
''' Asks for a whole number between minValue and maxValue; value holds it after OK. OK stays
''' disabled while the text is no number of that range.
''' </summary>
Friend Class frmInteger
    Inherits System.Windows.Forms.Form

    Private Enum ELabel
        ETitle = 0
        EValue = 1
    End Enum

    Private minValue As Integer
    Private maxValue As Integer
    Public value As Integer

    Public Sub New(ByVal minValue As Integer, ByVal maxValue As Integer, ByVal Label As String, ByVal title As String, ByVal icon As Icon, ByVal value As Integer)
        MyBase.New()
        InitializeComponent()
        Me.minValue = minValue
        Me.maxValue = maxValue
        Me.value = value
        ' Empty title and label take the texts of the dialog's domain.
        Text = IIf(title = "", GlobMMessage.FindMessage(GDeclaration.EGUIDomain.EGUIDfrmInteger, ELabel.ETitle), title)
        lblValue.Text = IIf(Label = "", GlobMMessage.FindMessage(GDeclaration.EGUIDomain.EGUIDfrmInteger, ELabel.EValue), Label)
        If icon IsNot Nothing Then Me.Icon = icon
        cmdOK.Text = GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUCancel)
        mskValue.Text = CStr(value)
    End Sub

    Private Function IsValueValid(ByRef result As Integer) As Boolean
        Return Integer.TryParse(Trim(mskValue.Text), result) AndAlso result >= minValue AndAlso result <= maxValue
    End Function

    Private Sub mskValue_Change(ByVal sender As Object, ByVal e As EventArgs) Handles mskValue.Change
        cmdOK.Enabled = GUII.IsFieldValid(IsValueValid(Nothing), lblValue)
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        If Not IsValueValid(value) Then Return
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub
End Class

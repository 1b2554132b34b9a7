''' <summary>
''' Asks for one line of text.
''' </summary>
Friend Class frmInputComment
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Shows Text as the question under the title Caption, DefaultValue in the field. True and
    ''' the text typed in Value on OK; False and Value unchanged on Cancel.
    ''' </summary>
    Public Function InputValue(ByRef Caption As String, ByRef Text As String, ByRef Value As String, Optional ByRef DefaultValue As String = "") As Boolean
        Me.Text = Caption
        lblText.Text = Text
        txtValue.Text = DefaultValue
        cmdOK.Text = GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUCancel)
        If ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return False
        Value = txtValue.Text
        Return True
    End Function
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OneToNRelationLocalizedText
    ''' <summary>
    ''' Required by the Windows Form Designer
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub


    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ColumnHeaderLanguage = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderValue = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'listViewSelection
        '
        Me.listViewSelection.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderLanguage, Me.ColumnHeaderValue})
        Me.listViewSelection.Size = New System.Drawing.Size(320, 144)
        '
        'ColumnHeaderLanguage
        '
        Me.ColumnHeaderLanguage.Text = "Language"
        Me.ColumnHeaderLanguage.Width = 137
        '
        'ColumnHeaderValue
        '
        Me.ColumnHeaderValue.Text = "Value"
        Me.ColumnHeaderValue.Width = 138
        '
        'ControlLocalizedText
        '
        Me.Customization = CType(17, TorvoZo.Windows.Forms.OneToNRelationCustomization)
        Me.Name = "ControlLocalizedText"
        Me.SelectedObjects = New Object(-1) {}
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents ColumnHeaderLanguage As System.Windows.Forms.ColumnHeader
    Private WithEvents ColumnHeaderValue As System.Windows.Forms.ColumnHeader


End Class

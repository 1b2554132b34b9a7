<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OneToNRelationAction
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
        Me.ColumnHeaderAction = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderTarget = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'listViewSelection
        '
        Me.listViewSelection.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderAction, Me.ColumnHeaderTarget})
        Me.listViewSelection.Size = New System.Drawing.Size(317, 144)
        '
        'ColumnHeaderAction
        '
        Me.ColumnHeaderAction.Text = "Action"
        Me.ColumnHeaderAction.Width = 137
        '
        'ColumnHeaderTarget
        '
        Me.ColumnHeaderTarget.Text = "Target"
        Me.ColumnHeaderTarget.Width = 138
        '
        'OneToNRelationAction
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Customization = CType(23, TorvoZo.Windows.Forms.OneToNRelationCustomization)
        Me.Name = "OneToNRelationAction"
        Me.SelectedObjects = New Object(-1) {}
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents ColumnHeaderAction As System.Windows.Forms.ColumnHeader
    Private WithEvents ColumnHeaderTarget As System.Windows.Forms.ColumnHeader


End Class

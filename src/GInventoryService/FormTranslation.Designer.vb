<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTranslation
    Inherits TorvoZo.Windows.Forms.SecondaryWindowForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelTranslation = New System.Windows.Forms.Label
        Me.TextBoxTranslation = New System.Windows.Forms.TextBox
        CType(Me.pictureBoxObjectImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelHeader.SuspendLayout()
        Me.panelMain.SuspendLayout()
        Me.panelUserControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'labelGlossaryDefinition
        '
        Me.labelGlossaryDefinition.Size = New System.Drawing.Size(117, 52)
        '
        'panelHeader
        '
        Me.panelHeader.Margin = New System.Windows.Forms.Padding(48, 22, 48, 22)
        '
        'labelHeader
        '
        Me.labelHeader.Margin = New System.Windows.Forms.Padding(48, 0, 48, 0)
        '
        'panelUserControl
        '
        Me.panelUserControl.Controls.Add(Me.LabelTranslation)
        Me.panelUserControl.Controls.Add(Me.TextBoxTranslation)
        '
        'LabelTranslation
        '
        Me.LabelTranslation.AutoSize = True
        Me.LabelTranslation.Location = New System.Drawing.Point(12, 22)
        Me.LabelTranslation.Name = "LabelTranslation"
        Me.LabelTranslation.Size = New System.Drawing.Size(64, 13)
        Me.LabelTranslation.TabIndex = 3
        Me.LabelTranslation.Text = "Translation:"
        '
        'TextBoxTranslation
        '
        Me.TextBoxTranslation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxTranslation.Location = New System.Drawing.Point(157, 19)
        Me.TextBoxTranslation.Name = "TextBoxTranslation"
        Me.TextBoxTranslation.Size = New System.Drawing.Size(423, 21)
        Me.TextBoxTranslation.TabIndex = 2
        '
        'FormTranslation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(592, 366)
        Me.Margin = New System.Windows.Forms.Padding(48, 22, 48, 22)
        Me.Name = "FormTranslation"
        CType(Me.pictureBoxObjectImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelHeader.ResumeLayout(False)
        Me.panelHeader.PerformLayout()
        Me.panelMain.ResumeLayout(False)
        Me.panelUserControl.ResumeLayout(False)
        Me.panelUserControl.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents LabelTranslation As System.Windows.Forms.Label
    Private WithEvents TextBoxTranslation As System.Windows.Forms.TextBox
End Class

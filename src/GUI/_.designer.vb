Partial Class _
	frmSplash
	Inherits System.Windows.Forms.Form

	'Form remplace la méthode Dispose pour nettoyer la liste des composants.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	'Requise par le Concepteur Windows Form
	Private components As System.ComponentModel.IContainer
	Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Private WithEvents picCompany As System.Windows.Forms.PictureBox
	Private WithEvents picExe As System.Windows.Forms.PictureBox
	Private WithEvents lblCopyright As System.Windows.Forms.Label
	Private WithEvents lblVersion As System.Windows.Forms.Label
	Private WithEvents lblProductName As System.Windows.Forms.Label
	Private WithEvents fraSplash As System.Windows.Forms.GroupBox

    ' REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    ' Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    ' Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSplash))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraSplash = New System.Windows.Forms.GroupBox()
        Me.picCompany = New System.Windows.Forms.PictureBox()
        Me.picExe = New System.Windows.Forms.PictureBox()
        Me.lblCopyright = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblProductName = New System.Windows.Forms.Label()
        Me.fraSplash.SuspendLayout()
        CType(Me.picCompany, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picExe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraSplash
        '
        Me.fraSplash.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraSplash.Controls.Add(Me.picCompany)
        Me.fraSplash.Controls.Add(Me.picExe)
        Me.fraSplash.Controls.Add(Me.lblCopyright)
        Me.fraSplash.Controls.Add(Me.lblVersion)
        Me.fraSplash.Controls.Add(Me.lblProductName)
        Me.fraSplash.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSplash.Location = New System.Drawing.Point(9, 4)
        Me.fraSplash.Name = "fraSplash"
        Me.fraSplash.Size = New System.Drawing.Size(456, 228)
        Me.fraSplash.TabIndex = 0
        Me.fraSplash.TabStop = False
        '
        'picCompany
        '
        Me.picCompany.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picCompany.BackColor = System.Drawing.SystemColors.Control
        Me.picCompany.Cursor = System.Windows.Forms.Cursors.Default
        Me.picCompany.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picCompany.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picCompany.Location = New System.Drawing.Point(305, 16)
        Me.picCompany.Name = "picCompany"
        Me.picCompany.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picCompany.Size = New System.Drawing.Size(142, 33)
        Me.picCompany.TabIndex = 5
        Me.picCompany.TabStop = False
        '
        'picExe
        '
        Me.picExe.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.picExe.BackColor = System.Drawing.SystemColors.Control
        Me.picExe.Cursor = System.Windows.Forms.Cursors.Default
        Me.picExe.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picExe.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picExe.Location = New System.Drawing.Point(21, 84)
        Me.picExe.Name = "picExe"
        Me.picExe.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picExe.Size = New System.Drawing.Size(48, 48)
        Me.picExe.TabIndex = 4
        Me.picExe.TabStop = False
        '
        'lblCopyright
        '
        Me.lblCopyright.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCopyright.BackColor = System.Drawing.SystemColors.Control
        Me.lblCopyright.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCopyright.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCopyright.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCopyright.Location = New System.Drawing.Point(15, 174)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCopyright.Size = New System.Drawing.Size(430, 45)
        Me.lblCopyright.TabIndex = 6
        Me.lblCopyright.Text = resources.GetString("lblCopyright.Text")
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.Location = New System.Drawing.Point(17, 16)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(125, 19)
        Me.lblVersion.TabIndex = 1
        Me.lblVersion.Text = "lblVersion 2.5.0"
        '
        'lblProductName
        '
        Me.lblProductName.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProductName.BackColor = System.Drawing.SystemColors.Control
        Me.lblProductName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProductName.Font = New System.Drawing.Font("Arial", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProductName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProductName.Location = New System.Drawing.Point(75, 54)
        Me.lblProductName.Name = "lblProductName"
        Me.lblProductName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProductName.Size = New System.Drawing.Size(370, 109)
        Me.lblProductName.TabIndex = 3
        Me.lblProductName.Text = "Application Name 'Module Name'"
        Me.lblProductName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmSplash
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(472, 240)
        Me.ControlBox = False
        Me.Controls.Add(Me.fraSplash)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(17, 94)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(478, 246)
        Me.Name = "frmSplash"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.fraSplash.ResumeLayout(False)
        Me.fraSplash.PerformLayout()
        CType(Me.picCompany, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picExe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class

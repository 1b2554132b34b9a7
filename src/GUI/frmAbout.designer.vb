<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmAbout
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Private WithEvents cmdOK As System.Windows.Forms.Button
	Private WithEvents picCompany As System.Windows.Forms.PictureBox
	Public WithEvents Line1 As System.Windows.Forms.Label
	Public WithEvents lblDescription As System.Windows.Forms.Label
	Public WithEvents lblCopyright As System.Windows.Forms.Label
	Private WithEvents lblDisclaimer As System.Windows.Forms.Label
	Public WithEvents picExe As System.Windows.Forms.PictureBox
	Private WithEvents lblVersion As System.Windows.Forms.Label
	Private WithEvents lblProductName As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Friend WithEvents picBackground As System.Windows.Forms.Panel
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
		Me.cmdOK = New System.Windows.Forms.Button
		Me.picCompany = New System.Windows.Forms.PictureBox
		Me.Line1 = New System.Windows.Forms.Label
		Me.lblDescription = New System.Windows.Forms.Label
		Me.lblCopyright = New System.Windows.Forms.Label
		Me.lblDisclaimer = New System.Windows.Forms.Label
		Me.picExe = New System.Windows.Forms.PictureBox
		Me.lblVersion = New System.Windows.Forms.Label
		Me.lblProductName = New System.Windows.Forms.Label
		Me.picBackground = New System.Windows.Forms.Panel
		CType(Me.picCompany, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.picExe, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.picBackground.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdOK
		'
		Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdOK.Location = New System.Drawing.Point(347, 258)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(110, 27)
		Me.cmdOK.TabIndex = 1
		Me.cmdOK.Text = "cmdOK"
		'
		'picCompany
		'
		Me.picCompany.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.picCompany.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picCompany.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picCompany.Location = New System.Drawing.Point(315, 10)
		Me.picCompany.Name = "picCompany"
		Me.picCompany.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picCompany.Size = New System.Drawing.Size(142, 33)
		Me.picCompany.TabIndex = 0
		Me.picCompany.TabStop = False
		'
		'Line1
		'
		Me.Line1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Line1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Line1.Location = New System.Drawing.Point(9, 219)
		Me.Line1.Name = "Line1"
		Me.Line1.Size = New System.Drawing.Size(448, 1)
		Me.Line1.TabIndex = 2
		'
		'lblDescription
		'
		Me.lblDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblDescription.AutoEllipsis = True
		Me.lblDescription.BackColor = System.Drawing.SystemColors.Control
		Me.lblDescription.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDescription.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDescription.ForeColor = System.Drawing.Color.Black
		Me.lblDescription.Location = New System.Drawing.Point(58, 180)
		Me.lblDescription.Name = "lblDescription"
		Me.lblDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDescription.Size = New System.Drawing.Size(399, 34)
		Me.lblDescription.TabIndex = 7
		Me.lblDescription.Text = "lblDescription"
		Me.lblDescription.UseMnemonic = False
		'
		'lblCopyright
		'
		Me.lblCopyright.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblCopyright.AutoEllipsis = True
		Me.lblCopyright.BackColor = System.Drawing.SystemColors.Control
		Me.lblCopyright.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCopyright.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCopyright.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCopyright.Location = New System.Drawing.Point(58, 162)
		Me.lblCopyright.Name = "lblCopyright"
		Me.lblCopyright.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCopyright.Size = New System.Drawing.Size(399, 17)
		Me.lblCopyright.TabIndex = 6
		Me.lblCopyright.Text = "lblCopyright"
		Me.lblCopyright.UseMnemonic = False
		'
		'lblDisclaimer
		'
		Me.lblDisclaimer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblDisclaimer.AutoEllipsis = True
		Me.lblDisclaimer.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.lblDisclaimer.Location = New System.Drawing.Point(9, 224)
		Me.lblDisclaimer.Name = "lblDisclaimer"
		Me.lblDisclaimer.Size = New System.Drawing.Size(336, 89)
		Me.lblDisclaimer.TabIndex = 5
		Me.lblDisclaimer.Text = "lblDisclaimer..."
		Me.lblDisclaimer.UseMnemonic = False
		'
		'picExe
		'
		Me.picExe.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.picExe.BackColor = System.Drawing.Color.Transparent
		Me.picExe.Cursor = System.Windows.Forms.Cursors.Default
		Me.picExe.Location = New System.Drawing.Point(7, 172)
		Me.picExe.Name = "picExe"
		Me.picExe.Size = New System.Drawing.Size(32, 32)
		Me.picExe.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.picExe.TabIndex = 8
		Me.picExe.TabStop = False
		'
		'lblVersion
		'
		Me.lblVersion.AutoSize = True
		Me.lblVersion.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblVersion.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblVersion.Location = New System.Drawing.Point(58, 8)
		Me.lblVersion.Name = "lblVersion"
		Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblVersion.Size = New System.Drawing.Size(200, 19)
		Me.lblVersion.TabIndex = 3
		Me.lblVersion.Text = "Version 10.10.10.10 SP10"
		Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.lblVersion.UseMnemonic = False
		'
		'lblProductName
		'
		Me.lblProductName.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblProductName.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblProductName.Location = New System.Drawing.Point(58, 56)
		Me.lblProductName.Name = "lblProductName"
		Me.lblProductName.Size = New System.Drawing.Size(399, 93)
		Me.lblProductName.TabIndex = 2
		Me.lblProductName.Text = "Application 'Module'"
		Me.lblProductName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.lblProductName.UseMnemonic = False
		'
		'picBackground
		'
		Me.picBackground.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.picBackground.BackgroundImage = CType(resources.GetObject("picBackground.BackgroundImage"), System.Drawing.Image)
		Me.picBackground.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
		Me.picBackground.Controls.Add(Me.picExe)
		Me.picBackground.Location = New System.Drawing.Point(5, 7)
		Me.picBackground.Name = "picBackground"
		Me.picBackground.Size = New System.Drawing.Size(47, 207)
		Me.picBackground.TabIndex = 10
		'
		'frmAbout
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.AutoSize = True
		Me.CancelButton = Me.cmdOK
		Me.ClientSize = New System.Drawing.Size(469, 311)
		Me.Controls.Add(Me.picBackground)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.picCompany)
		Me.Controls.Add(Me.Line1)
		Me.Controls.Add(Me.lblDescription)
		Me.Controls.Add(Me.lblCopyright)
		Me.Controls.Add(Me.lblDisclaimer)
		Me.Controls.Add(Me.lblVersion)
		Me.Controls.Add(Me.lblProductName)
		Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Location = New System.Drawing.Point(156, 129)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(420, 260)
		Me.Name = "frmAbout"
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "frmAbout"
		CType(Me.picCompany, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.picExe, System.ComponentModel.ISupportInitialize).EndInit()
		Me.picBackground.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region
End Class

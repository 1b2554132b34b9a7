<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigureAndTest
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigureAndTest))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.txtDisplay = New System.Windows.Forms.TextBox
		Me.cmdRead = New System.Windows.Forms.Button
		Me.cmdClose = New System.Windows.Forms.Button
		Me.CmdVersion = New System.Windows.Forms.Button
		Me.cmdUpdateFirmware = New System.Windows.Forms.Button
		Me.SuspendLayout()
		txtDisplay.AcceptsReturn = True
		txtDisplay.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Top
		txtDisplay.BackColor = System.Drawing.SystemColors.Window
		txtDisplay.Cursor = System.Windows.Forms.Cursors.IBeam
		txtDisplay.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		txtDisplay.ForeColor = System.Drawing.SystemColors.WindowText
		txtDisplay.Location = New System.Drawing.Point(8, 8)
		txtDisplay.MaxLength = 0
		txtDisplay.Multiline = True
		txtDisplay.Name = "txtDisplay"
		txtDisplay.ReadOnly = True
		txtDisplay.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtDisplay.Size = New System.Drawing.Size(571, 231)
		txtDisplay.TabIndex = 3
		cmdRead.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		cmdRead.BackColor = System.Drawing.SystemColors.Control
		cmdRead.Cursor = System.Windows.Forms.Cursors.Default
		cmdRead.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		cmdRead.ForeColor = System.Drawing.SystemColors.ControlText
		cmdRead.Location = New System.Drawing.Point(366, 254)
		cmdRead.Name = "cmdRead"
		cmdRead.RightToLeft = System.Windows.Forms.RightToLeft.No
		cmdRead.Size = New System.Drawing.Size(127, 27)
		cmdRead.TabIndex = 2
		cmdRead.Text = "Read KeyCard"
		cmdRead.UseVisualStyleBackColor = True
		cmdClose.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		cmdClose.BackColor = System.Drawing.SystemColors.Control
		cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
		cmdClose.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		cmdClose.Location = New System.Drawing.Point(499, 254)
		cmdClose.Name = "cmdClose"
		cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		cmdClose.Size = New System.Drawing.Size(80, 27)
		cmdClose.TabIndex = 0
		cmdClose.Text = "cmdClose"
		cmdClose.UseVisualStyleBackColor = True
		Me.CmdVersion.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		Me.CmdVersion.Location = New System.Drawing.Point(254, 255)
		Me.CmdVersion.Name = "CmdVersion"
		Me.CmdVersion.Size = New System.Drawing.Size(106, 26)
		Me.CmdVersion.TabIndex = 4
		Me.CmdVersion.Text = "Version"
		Me.CmdVersion.UseVisualStyleBackColor = True
		Me.cmdUpdateFirmware.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		Me.cmdUpdateFirmware.Location = New System.Drawing.Point(51, 255)
		Me.cmdUpdateFirmware.Name = "cmdUpdateFirmware"
		Me.cmdUpdateFirmware.Size = New System.Drawing.Size(197, 26)
		Me.cmdUpdateFirmware.TabIndex = 5
		Me.cmdUpdateFirmware.Text = "Update Firmware"
		Me.cmdUpdateFirmware.UseVisualStyleBackColor = True
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdClose
		Me.ClientSize = New System.Drawing.Size(589, 292)
		Me.Controls.Add(Me.cmdUpdateFirmware)
		Me.Controls.Add(Me.CmdVersion)
		Me.Controls.Add(txtDisplay)
		Me.Controls.Add(cmdRead)
		Me.Controls.Add(cmdClose)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmConfigureAndTest"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "frmConfigureAndTest"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents txtDisplay As System.Windows.Forms.TextBox
	Public WithEvents cmdRead As System.Windows.Forms.Button
	Friend WithEvents CmdVersion As System.Windows.Forms.Button
	Friend WithEvents cmdUpdateFirmware As System.Windows.Forms.Button
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Private components As System.ComponentModel.IContainer
#End Region 
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmConfig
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
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfig))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.mskLogo = New System.Windows.Forms.TextBox
		Me.cmdSearch = New System.Windows.Forms.Button
		Me.chkReturnList = New System.Windows.Forms.CheckBox
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdHelp = New System.Windows.Forms.Button
		Me.lblLogo = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'mskLogo
		'
		Me.mskLogo.AcceptsReturn = True
		Me.mskLogo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskLogo.BackColor = System.Drawing.SystemColors.Window
		Me.mskLogo.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.mskLogo.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskLogo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.mskLogo.Location = New System.Drawing.Point(12, 29)
		Me.mskLogo.MaxLength = 64
		Me.mskLogo.Multiline = True
		Me.mskLogo.Name = "mskLogo"
		Me.mskLogo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.mskLogo.Size = New System.Drawing.Size(335, 25)
		Me.mskLogo.TabIndex = 5
		'
		'cmdSearch
		'
		Me.cmdSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdSearch.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSearch.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSearch.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSearch.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSearch.Location = New System.Drawing.Point(358, 28)
		Me.cmdSearch.Name = "cmdSearch"
		Me.cmdSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSearch.Size = New System.Drawing.Size(80, 27)
		Me.cmdSearch.TabIndex = 4
		Me.cmdSearch.Text = "Browse ..."
		Me.cmdSearch.UseVisualStyleBackColor = True
		'
		'chkReturnList
		'
		Me.chkReturnList.BackColor = System.Drawing.SystemColors.Control
		Me.chkReturnList.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkReturnList.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkReturnList.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkReturnList.Location = New System.Drawing.Point(12, 62)
		Me.chkReturnList.Name = "chkReturnList"
		Me.chkReturnList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkReturnList.Size = New System.Drawing.Size(377, 24)
		Me.chkReturnList.TabIndex = 3
		Me.chkReturnList.Text = "chkReturnList"
		Me.chkReturnList.UseVisualStyleBackColor = False
		'
		'cmdOK
		'
		Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(186, 103)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.cmdOK.Size = New System.Drawing.Size(80, 27)
		Me.cmdOK.TabIndex = 0
		Me.cmdOK.Text = "&OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(272, 103)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
		Me.cmdCancel.TabIndex = 1
		Me.cmdCancel.Text = "&Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdHelp
		'
		Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdHelp.Location = New System.Drawing.Point(358, 103)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
		Me.cmdHelp.TabIndex = 2
		Me.cmdHelp.Text = "&hELP"
		Me.cmdHelp.UseVisualStyleBackColor = True
		'
		'lblLogo
		'
		Me.lblLogo.AutoSize = True
		Me.lblLogo.BackColor = System.Drawing.SystemColors.Control
		Me.lblLogo.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLogo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLogo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLogo.Location = New System.Drawing.Point(12, 7)
		Me.lblLogo.Name = "lblLogo"
		Me.lblLogo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLogo.Size = New System.Drawing.Size(44, 16)
		Me.lblLogo.TabIndex = 6
		Me.lblLogo.Text = "&Logo :"
		'
		'frmConfig
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(460, 151)
		Me.Controls.Add(Me.mskLogo)
		Me.Controls.Add(Me.lblLogo)
		Me.Controls.Add(Me.cmdSearch)
		Me.Controls.Add(Me.chkReturnList)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdHelp)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 32)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(466, 183)
		Me.Name = "frmConfig"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Form1"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents mskLogo As System.Windows.Forms.TextBox
	Public WithEvents cmdSearch As System.Windows.Forms.Button
	Public WithEvents chkReturnList As System.Windows.Forms.CheckBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents lblLogo As System.Windows.Forms.Label
#End Region
End Class

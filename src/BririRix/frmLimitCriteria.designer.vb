<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLimitCriteria
#Region "Windows Form Designer generated code "
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Private components As System.ComponentModel.IContainer
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLimitCriteria))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmbCriteria = New System.Windows.Forms.ComboBox
        Me.cmdSelect = New System.Windows.Forms.Button
        Me.GEComparison = New GXECombo.GECombo
        Me.txtVal = New System.Windows.Forms.TextBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.GNumVal = New GXNumeric.GNumeric
        Me.lblComparison = New System.Windows.Forms.Label
        Me.lblCriteria = New System.Windows.Forms.Label
        Me.lblVal = New System.Windows.Forms.Label
        CType(Me.GEComparison, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GNumVal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbCriteria
        '
        Me.cmbCriteria.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCriteria.BackColor = System.Drawing.SystemColors.Window
        Me.cmbCriteria.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbCriteria.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCriteria.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCriteria.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbCriteria.Location = New System.Drawing.Point(123, 27)
        Me.cmbCriteria.Name = "cmbCriteria"
        Me.cmbCriteria.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbCriteria.Size = New System.Drawing.Size(418, 24)
        Me.cmbCriteria.Sorted = True
        Me.cmbCriteria.TabIndex = 1
        '
        'cmdSelect
        '
        Me.cmdSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelect.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelect.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelect.Location = New System.Drawing.Point(507, 87)
        Me.cmdSelect.Name = "cmdSelect"
        Me.cmdSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelect.Size = New System.Drawing.Size(34, 24)
        Me.cmdSelect.TabIndex = 6
        Me.cmdSelect.Text = "..."
        Me.cmdSelect.UseVisualStyleBackColor = True
        '
        'GEComparison
        '
        Me.GEComparison.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GEComparison.BoundText = ""
        Me.GEComparison.DatabaseName = Nothing
        Me.GEComparison.Domain = "0"
        Me.GEComparison.EmptyAllowed = False
        Me.GEComparison.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GEComparison.FontSize = 10
        Me.GEComparison.GEnabled = True
        Me.GEComparison.Language = Nothing
        Me.GEComparison.Location = New System.Drawing.Point(123, 57)
        Me.GEComparison.Name = "GEComparison"
        Me.GEComparison.Size = New System.Drawing.Size(416, 24)
        Me.GEComparison.TabIndex = 3
        '
        'txtVal
        '
        Me.txtVal.AcceptsReturn = True
        Me.txtVal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtVal.BackColor = System.Drawing.SystemColors.Window
        Me.txtVal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtVal.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtVal.Location = New System.Drawing.Point(123, 86)
        Me.txtVal.MaxLength = 0
        Me.txtVal.Multiline = True
        Me.txtVal.Name = "txtVal"
        Me.txtVal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtVal.Size = New System.Drawing.Size(377, 24)
        Me.txtVal.TabIndex = 5
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(440, 133)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(101, 27)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(333, 133)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(101, 27)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'GNumVal
        '
        Me.GNumVal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GNumVal.BackColor = System.Drawing.SystemColors.Window
        Me.GNumVal.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GNumVal.FontSize = CType(10, Short)
        Me.GNumVal.GAllowEmpty = False
        Me.GNumVal.GEnabled = True
        Me.GNumVal.Location = New System.Drawing.Point(124, 87)
        Me.GNumVal.Name = "GNumVal"
        Me.GNumVal.Negative = False
        Me.GNumVal.Size = New System.Drawing.Size(416, 23)
        Me.GNumVal.TabIndex = 7
        Me.GNumVal.ViewFormat = ""
        Me.GNumVal.Visible = False
        '
        'lblComparison
        '
        Me.lblComparison.AutoSize = True
        Me.lblComparison.BackColor = System.Drawing.SystemColors.Control
        Me.lblComparison.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblComparison.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComparison.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblComparison.Location = New System.Drawing.Point(16, 60)
        Me.lblComparison.Name = "lblComparison"
        Me.lblComparison.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblComparison.Size = New System.Drawing.Size(98, 16)
        Me.lblComparison.TabIndex = 2
        Me.lblComparison.Text = "lblComparison :"
        '
        'lblCriteria
        '
        Me.lblCriteria.AutoSize = True
        Me.lblCriteria.BackColor = System.Drawing.SystemColors.Control
        Me.lblCriteria.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCriteria.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCriteria.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCriteria.Location = New System.Drawing.Point(16, 29)
        Me.lblCriteria.Name = "lblCriteria"
        Me.lblCriteria.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCriteria.Size = New System.Drawing.Size(72, 16)
        Me.lblCriteria.TabIndex = 0
        Me.lblCriteria.Text = "lblCriteria :"
        '
        'lblVal
        '
        Me.lblVal.AutoSize = True
        Me.lblVal.BackColor = System.Drawing.SystemColors.Control
        Me.lblVal.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVal.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVal.Location = New System.Drawing.Point(17, 89)
        Me.lblVal.Name = "lblVal"
        Me.lblVal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVal.Size = New System.Drawing.Size(48, 16)
        Me.lblVal.TabIndex = 4
        Me.lblVal.Text = "lblVal :"
        '
        'frmLimitCriteria
        '
        Me.AcceptButton = Me.cmdOK
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(565, 182)
        Me.Controls.Add(Me.cmbCriteria)
        Me.Controls.Add(Me.cmdSelect)
        Me.Controls.Add(Me.GEComparison)
        Me.Controls.Add(Me.txtVal)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GNumVal)
        Me.Controls.Add(Me.lblComparison)
        Me.Controls.Add(Me.lblCriteria)
        Me.Controls.Add(Me.lblVal)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLimitCriteria"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmLimitCriteria"
        CType(Me.GEComparison, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GNumVal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmbCriteria As System.Windows.Forms.ComboBox
    Public WithEvents cmdSelect As System.Windows.Forms.Button
    Public WithEvents GEComparison As GXECombo.GECombo
    Public WithEvents txtVal As System.Windows.Forms.TextBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents GNumVal As GXNumeric.GNumeric
    Public WithEvents lblComparison As System.Windows.Forms.Label
    Public WithEvents lblCriteria As System.Windows.Forms.Label
    Public WithEvents lblVal As System.Windows.Forms.Label
#End Region
End Class

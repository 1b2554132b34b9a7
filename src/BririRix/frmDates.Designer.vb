<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDates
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
	Public WithEvents cmdPeriod As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents mskStartDate As GXMask.GMask
	Public WithEvents mskEndDate As GXMask.GMask
	Public WithEvents lblStartDate As System.Windows.Forms.Label
	Public WithEvents lblEndDate As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDates))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdPeriod = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.mskStartDate = New GXMask.GMask
		Me.mskEndDate = New GXMask.GMask
		Me.lblStartDate = New System.Windows.Forms.Label
		Me.lblEndDate = New System.Windows.Forms.Label
		CType(Me.mskStartDate, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskEndDate, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.cmdPeriod.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPeriod.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdPeriod.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdPeriod.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPeriod.Image = CType(resources.GetObject("cmdPeriod.Image"), System.Drawing.Image)
		Me.cmdPeriod.Location = New System.Drawing.Point(14, 26)
		Me.cmdPeriod.Name = "cmdPeriod"
		Me.cmdPeriod.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPeriod.Size = New System.Drawing.Size(26, 26)
		Me.cmdPeriod.TabIndex = 6
		Me.cmdPeriod.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdPeriod.UseVisualStyleBackColor = True
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(300, 86)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(101, 27)
		Me.cmdCancel.TabIndex = 5
		Me.cmdCancel.Text = "cmdCancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(193, 86)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(101, 27)
		Me.cmdOK.TabIndex = 4
		Me.cmdOK.Text = "cmdOK"
		Me.cmdOK.UseVisualStyleBackColor = True
		Me.mskStartDate.BackColor = System.Drawing.SystemColors.Window
		Me.mskStartDate.BorderStyle = CType(1, Short)
		Me.mskStartDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskStartDate.FontBold = False
		Me.mskStartDate.FontSize = CType(10, Short)
		Me.mskStartDate.GEnabled = True
		CType(Me.mskStartDate, System.Windows.Forms.Control).Location = New System.Drawing.Point(111, 26)
		Me.mskStartDate.Mask = "##/##/####"
		Me.mskStartDate.MaxLength = CType(0, Short)
		CType(Me.mskStartDate, System.Windows.Forms.Control).Name = "mskStartDate"
		Me.mskStartDate.PasswordChar = ""
		Me.mskStartDate.PromptInclude = True
		CType(Me.mskStartDate, System.Windows.Forms.Control).Size = New System.Drawing.Size(109, 23)
		CType(Me.mskStartDate, System.Windows.Forms.Control).TabIndex = 1
		Me.mskStartDate.UpperLower = True
		Me.mskEndDate.BackColor = System.Drawing.SystemColors.Window
		Me.mskEndDate.BorderStyle = CType(1, Short)
		Me.mskEndDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskEndDate.FontBold = False
		Me.mskEndDate.FontSize = CType(10, Short)
		Me.mskEndDate.GEnabled = True
		CType(Me.mskEndDate, System.Windows.Forms.Control).Location = New System.Drawing.Point(292, 26)
		Me.mskEndDate.Mask = "##/##/####"
		Me.mskEndDate.MaxLength = CType(0, Short)
		CType(Me.mskEndDate, System.Windows.Forms.Control).Name = "mskEndDate"
		Me.mskEndDate.PasswordChar = ""
		Me.mskEndDate.PromptInclude = True
		CType(Me.mskEndDate, System.Windows.Forms.Control).Size = New System.Drawing.Size(109, 23)
		CType(Me.mskEndDate, System.Windows.Forms.Control).TabIndex = 3
		Me.mskEndDate.UpperLower = True
		Me.lblStartDate.AutoSize = True
		Me.lblStartDate.BackColor = System.Drawing.SystemColors.Control
		Me.lblStartDate.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStartDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStartDate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblStartDate.Location = New System.Drawing.Point(55, 30)
		Me.lblStartDate.Name = "lblStartDate"
		Me.lblStartDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStartDate.Size = New System.Drawing.Size(75, 16)
		Me.lblStartDate.TabIndex = 0
		Me.lblStartDate.Text = "lblStartDate"
		Me.lblEndDate.AutoSize = True
		Me.lblEndDate.BackColor = System.Drawing.SystemColors.Control
		Me.lblEndDate.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblEndDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblEndDate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblEndDate.Location = New System.Drawing.Point(252, 30)
		Me.lblEndDate.Name = "lblEndDate"
		Me.lblEndDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblEndDate.Size = New System.Drawing.Size(68, 16)
		Me.lblEndDate.TabIndex = 2
		Me.lblEndDate.Text = "lblEndDate"
		Me.AcceptButton = Me.cmdOK
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(425, 134)
		Me.Controls.Add(Me.cmdPeriod)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.mskStartDate)
		Me.Controls.Add(Me.mskEndDate)
		Me.Controls.Add(Me.lblStartDate)
		Me.Controls.Add(Me.lblEndDate)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 23)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmDates"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "frmDates"
		CType(Me.mskStartDate, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskEndDate, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPeriodType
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents picPT As System.Windows.Forms.PictureBox
    Public WithEvents mskCode As GXMask.GMask
	Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents lblCodeValue As System.Windows.Forms.Label
	Public WithEvents fraId As System.Windows.Forms.GroupBox
    Public WithEvents mskLabel As GXMask.GMask
    Public WithEvents lblCompanyCodeValue As System.Windows.Forms.Label
    Public WithEvents lblCompanyCode As System.Windows.Forms.Label
    Public WithEvents lblLabel As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPeriodType))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.fraId = New System.Windows.Forms.GroupBox
        Me.lblCompanyCodeValue = New System.Windows.Forms.Label
        Me.lblCompanyCode = New System.Windows.Forms.Label
        Me.picPT = New System.Windows.Forms.PictureBox
        Me.mskCode = New GXMask.GMask
        Me.lblCode = New System.Windows.Forms.Label
        Me.lblCodeValue = New System.Windows.Forms.Label
        Me.mskLabel = New GXMask.GMask
        Me.lblLabel = New System.Windows.Forms.Label
        Me.fraId.SuspendLayout()
        CType(Me.picPT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(311, 127)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 4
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
        Me.cmdOK.Location = New System.Drawing.Point(225, 127)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'fraId
        '
        Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraId.BackColor = System.Drawing.SystemColors.Control
        Me.fraId.Controls.Add(Me.lblCompanyCodeValue)
        Me.fraId.Controls.Add(Me.lblCompanyCode)
        Me.fraId.Controls.Add(Me.picPT)
        Me.fraId.Controls.Add(Me.mskCode)
        Me.fraId.Controls.Add(Me.lblCode)
        Me.fraId.Controls.Add(Me.lblCodeValue)
        Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraId.Location = New System.Drawing.Point(6, 0)
        Me.fraId.Name = "fraId"
        Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraId.Size = New System.Drawing.Size(385, 65)
        Me.fraId.TabIndex = 0
        Me.fraId.TabStop = False
        Me.fraId.Text = "Identification"
        Me.fraId.UseCompatibleTextRendering = True
        '
        'lblCompanyCodeValue
        '
        Me.lblCompanyCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompanyCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompanyCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCompanyCodeValue.Location = New System.Drawing.Point(268, 28)
        Me.lblCompanyCodeValue.Name = "lblCompanyCodeValue"
        Me.lblCompanyCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyCodeValue.Size = New System.Drawing.Size(65, 16)
        Me.lblCompanyCodeValue.TabIndex = 23
        Me.lblCompanyCodeValue.Text = "CompanyCode"
        '
        'lblCompanyCode
        '
        Me.lblCompanyCode.AutoSize = True
        Me.lblCompanyCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompanyCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompanyCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompanyCode.Location = New System.Drawing.Point(163, 28)
        Me.lblCompanyCode.Name = "lblCompanyCode"
        Me.lblCompanyCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyCode.Size = New System.Drawing.Size(99, 16)
        Me.lblCompanyCode.TabIndex = 22
        Me.lblCompanyCode.Text = "CompanyCode :"
        '
        'picPT
        '
        Me.picPT.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picPT.Cursor = System.Windows.Forms.Cursors.Default
        Me.picPT.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picPT.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picPT.Image = CType(resources.GetObject("picPT.Image"), System.Drawing.Image)
        Me.picPT.Location = New System.Drawing.Point(339, 20)
        Me.picPT.Name = "picPT"
        Me.picPT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picPT.Size = New System.Drawing.Size(32, 32)
        Me.picPT.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picPT.TabIndex = 7
        Me.picPT.TabStop = False
        '
        'mskCode
        '
        Me.mskCode.BackColor = System.Drawing.SystemColors.Window
        Me.mskCode.BorderStyle = CType(1, Short)
        Me.mskCode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskCode.FontBold = False
        Me.mskCode.FontSize = CType(10, Short)
        Me.mskCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.mskCode.GEnabled = True
        Me.mskCode.Location = New System.Drawing.Point(78, 25)
        Me.mskCode.Mask = "AAAAA"
        Me.mskCode.MaxLength = CType(0, Short)
        Me.mskCode.Name = "mskCode"
        Me.mskCode.PasswordChar = Nothing
        Me.mskCode.PromptInclude = False
        Me.mskCode.Size = New System.Drawing.Size(73, 23)
        Me.mskCode.TabIndex = 1
        Me.mskCode.UpperLower = False
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCode.Location = New System.Drawing.Point(12, 28)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCode.Size = New System.Drawing.Size(46, 16)
        Me.lblCode.TabIndex = 0
        Me.lblCode.Text = "&Code :"
        '
        'lblCodeValue
        '
        Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCodeValue.Location = New System.Drawing.Point(64, 28)
        Me.lblCodeValue.Name = "lblCodeValue"
        Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodeValue.Size = New System.Drawing.Size(77, 16)
        Me.lblCodeValue.TabIndex = 8
        Me.lblCodeValue.Text = "code"
        '
        'mskLabel
        '
        Me.mskLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskLabel.BackColor = System.Drawing.SystemColors.Window
        Me.mskLabel.BorderStyle = CType(1, Short)
        Me.mskLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskLabel.FontBold = False
        Me.mskLabel.FontSize = CType(10, Short)
        Me.mskLabel.GEnabled = True
        Me.mskLabel.Location = New System.Drawing.Point(83, 80)
        Me.mskLabel.Mask = Nothing
        Me.mskLabel.MaxLength = CType(32, Short)
        Me.mskLabel.Name = "mskLabel"
        Me.mskLabel.PasswordChar = Nothing
        Me.mskLabel.PromptInclude = False
        Me.mskLabel.Size = New System.Drawing.Size(308, 23)
        Me.mskLabel.TabIndex = 2
        Me.mskLabel.UpperLower = True
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel.Location = New System.Drawing.Point(18, 83)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel.Size = New System.Drawing.Size(53, 16)
        Me.lblLabel.TabIndex = 1
        Me.lblLabel.Text = "&Libellé :"
        '
        'frmPeriodType
        '
        Me.AcceptButton = Me.cmdOK
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(398, 164)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fraId)
        Me.Controls.Add(Me.mskLabel)
        Me.Controls.Add(Me.lblLabel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(406, 198)
        Me.Name = "frmPeriodType"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "frmPeriodType"
        Me.fraId.ResumeLayout(False)
        Me.fraId.PerformLayout()
        CType(Me.picPT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class

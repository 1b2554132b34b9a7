Partial Class frmNewCompany
#Region "Windows Form Designer generated code "
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso Not components Is Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewCompany))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.fraId = New System.Windows.Forms.GroupBox()
		Me.picCompany = New System.Windows.Forms.PictureBox()
		Me.mskCode = New GXMask.GMask()
		Me.lblCode = New System.Windows.Forms.Label()
		Me.mskLabel = New GXMask.GMask()
		Me.lblLabel = New System.Windows.Forms.Label()
		Me.fraTemplate = New System.Windows.Forms.GroupBox()
		Me.lblTemplateDescription = New System.Windows.Forms.Label()
		Me.txtTemplateDescription = New System.Windows.Forms.TextBox()
		Me.cboTemplate = New System.Windows.Forms.ComboBox()
		Me.lblTemplateName = New System.Windows.Forms.Label()
		Me.fraId.SuspendLayout()
		CType(Me.picCompany, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraTemplate.SuspendLayout()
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
		Me.cmdCancel.Location = New System.Drawing.Point(420, 345)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
		Me.cmdCancel.TabIndex = 5
		Me.cmdCancel.Text = "&Annuler"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdOK
		'
		Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(334, 345)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(80, 27)
		Me.cmdOK.TabIndex = 4
		Me.cmdOK.Text = "&OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'fraId
		'
		Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraId.BackColor = System.Drawing.SystemColors.Control
		Me.fraId.Controls.Add(Me.picCompany)
		Me.fraId.Controls.Add(Me.mskCode)
		Me.fraId.Controls.Add(Me.lblCode)
		Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraId.Location = New System.Drawing.Point(10, 7)
		Me.fraId.Name = "fraId"
		Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraId.Size = New System.Drawing.Size(490, 65)
		Me.fraId.TabIndex = 0
		Me.fraId.TabStop = False
		Me.fraId.Text = "Identification"
		Me.fraId.UseCompatibleTextRendering = True
		'
		'picCompany
		'
		Me.picCompany.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.picCompany.Cursor = System.Windows.Forms.Cursors.Default
		Me.picCompany.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picCompany.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picCompany.Image = CType(resources.GetObject("picCompany.Image"), System.Drawing.Image)
		Me.picCompany.Location = New System.Drawing.Point(446, 20)
		Me.picCompany.Name = "picCompany"
		Me.picCompany.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picCompany.Size = New System.Drawing.Size(33, 33)
		Me.picCompany.TabIndex = 7
		Me.picCompany.TabStop = False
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
		Me.mskCode.Location = New System.Drawing.Point(115, 22)
		Me.mskCode.Mask = "#####"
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
		Me.lblCode.Location = New System.Drawing.Point(15, 28)
		Me.lblCode.Name = "lblCode"
		Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCode.Size = New System.Drawing.Size(46, 16)
		Me.lblCode.TabIndex = 0
		Me.lblCode.Text = "&Code :"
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
		Me.mskLabel.Location = New System.Drawing.Point(125, 90)
		Me.mskLabel.Mask = Nothing
		Me.mskLabel.MaxLength = CType(32, Short)
		Me.mskLabel.Name = "mskLabel"
		Me.mskLabel.PasswordChar = Nothing
		Me.mskLabel.PromptInclude = False
		Me.mskLabel.Size = New System.Drawing.Size(375, 23)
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
		Me.lblLabel.Location = New System.Drawing.Point(23, 93)
		Me.lblLabel.Name = "lblLabel"
		Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabel.Size = New System.Drawing.Size(53, 16)
		Me.lblLabel.TabIndex = 1
		Me.lblLabel.Text = "&Libellé :"
		'
		'fraTemplate
		'
		Me.fraTemplate.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraTemplate.Controls.Add(Me.lblTemplateDescription)
		Me.fraTemplate.Controls.Add(Me.txtTemplateDescription)
		Me.fraTemplate.Controls.Add(Me.cboTemplate)
		Me.fraTemplate.Controls.Add(Me.lblTemplateName)
		Me.fraTemplate.Location = New System.Drawing.Point(10, 136)
		Me.fraTemplate.Name = "fraTemplate"
		Me.fraTemplate.Size = New System.Drawing.Size(490, 194)
		Me.fraTemplate.TabIndex = 3
		Me.fraTemplate.TabStop = False
		Me.fraTemplate.Text = "Template:"
		'
		'lblTemplateDescription
		'
		Me.lblTemplateDescription.AutoSize = True
		Me.lblTemplateDescription.BackColor = System.Drawing.SystemColors.Control
		Me.lblTemplateDescription.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTemplateDescription.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTemplateDescription.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTemplateDescription.Location = New System.Drawing.Point(15, 55)
		Me.lblTemplateDescription.Name = "lblTemplateDescription"
		Me.lblTemplateDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTemplateDescription.Size = New System.Drawing.Size(76, 16)
		Me.lblTemplateDescription.TabIndex = 2
		Me.lblTemplateDescription.Text = "Description:"
		'
		'txtTemplateDescription
		'
		Me.txtTemplateDescription.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtTemplateDescription.Location = New System.Drawing.Point(115, 52)
		Me.txtTemplateDescription.Multiline = True
		Me.txtTemplateDescription.Name = "txtTemplateDescription"
		Me.txtTemplateDescription.ReadOnly = True
		Me.txtTemplateDescription.Size = New System.Drawing.Size(364, 122)
		Me.txtTemplateDescription.TabIndex = 3
		'
		'cboTemplate
		'
		Me.cboTemplate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cboTemplate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboTemplate.FormattingEnabled = True
		Me.cboTemplate.Location = New System.Drawing.Point(115, 22)
		Me.cboTemplate.Name = "cboTemplate"
		Me.cboTemplate.Size = New System.Drawing.Size(364, 24)
		Me.cboTemplate.TabIndex = 1
		'
		'lblTemplateName
		'
		Me.lblTemplateName.AutoSize = True
		Me.lblTemplateName.BackColor = System.Drawing.SystemColors.Control
		Me.lblTemplateName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTemplateName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTemplateName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTemplateName.Location = New System.Drawing.Point(15, 25)
		Me.lblTemplateName.Name = "lblTemplateName"
		Me.lblTemplateName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTemplateName.Size = New System.Drawing.Size(42, 16)
		Me.lblTemplateName.TabIndex = 0
		Me.lblTemplateName.Text = "Code:"
		'
		'frmNewCompany
		'
		Me.AcceptButton = Me.cmdOK
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(512, 390)
		Me.Controls.Add(Me.fraTemplate)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.fraId)
		Me.Controls.Add(Me.mskLabel)
		Me.Controls.Add(Me.lblLabel)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 32)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(436, 211)
		Me.Name = "frmNewCompany"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.Text = "Form1"
		Me.fraId.ResumeLayout(False)
		Me.fraId.PerformLayout()
		CType(Me.picCompany, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraTemplate.ResumeLayout(False)
		Me.fraTemplate.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents picCompany As System.Windows.Forms.PictureBox
	Public WithEvents mskCode As GXMask.GMask
	Public WithEvents lblCode As System.Windows.Forms.Label
	Public WithEvents fraId As System.Windows.Forms.GroupBox
	Public WithEvents mskLabel As GXMask.GMask
	Friend WithEvents fraTemplate As System.Windows.Forms.GroupBox
	Public WithEvents lblTemplateDescription As System.Windows.Forms.Label
	Friend WithEvents txtTemplateDescription As System.Windows.Forms.TextBox
	Friend WithEvents cboTemplate As System.Windows.Forms.ComboBox
	Public WithEvents lblTemplateName As System.Windows.Forms.Label
	Public WithEvents lblLabel As System.Windows.Forms.Label
#End Region 
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mdiBackground
#Region "Windows Form Designer generated code "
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
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents picBG As System.Windows.Forms.PictureBox
	Public WithEvents GComboPrinter As GXCombo.GCombo
	Public WithEvents mskCode As GXMask.GMask
	Public WithEvents lblPrinterTypeValue As System.Windows.Forms.Label
	Public WithEvents lblCodeValue As System.Windows.Forms.Label
	Public WithEvents lblPrinter As System.Windows.Forms.Label
	Public WithEvents lblCode As System.Windows.Forms.Label
	Public WithEvents fraId As System.Windows.Forms.GroupBox
	Public WithEvents mskLabel As GXMask.GMask
	Public WithEvents lblCompanyCodeValue As System.Windows.Forms.Label
	Public WithEvents lblCompanyCode As System.Windows.Forms.Label
	Public WithEvents lblLabel As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiBackground))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.fraId = New System.Windows.Forms.GroupBox
        Me.picBG = New System.Windows.Forms.PictureBox
        Me.lblCompanyCodeValue = New System.Windows.Forms.Label
        Me.lblCompanyCode = New System.Windows.Forms.Label
        Me.GComboPrinter = New GXCombo.GCombo
        Me.mskCode = New GXMask.GMask
        Me.lblPrinterTypeValue = New System.Windows.Forms.Label
        Me.lblCodeValue = New System.Windows.Forms.Label
        Me.lblPrinter = New System.Windows.Forms.Label
        Me.lblCode = New System.Windows.Forms.Label
        Me.mskLabel = New GXMask.GMask
        Me.lblLabel = New System.Windows.Forms.Label
        Me.fraId.SuspendLayout()
        CType(Me.picBG, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboPrinter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(673, 390)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Text = "A&ide"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(586, 390)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(499, 390)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'fraId
        '
        Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraId.BackColor = System.Drawing.SystemColors.Control
        Me.fraId.Controls.Add(Me.picBG)
        Me.fraId.Controls.Add(Me.lblCompanyCodeValue)
        Me.fraId.Controls.Add(Me.lblCompanyCode)
        Me.fraId.Controls.Add(Me.GComboPrinter)
        Me.fraId.Controls.Add(Me.mskCode)
        Me.fraId.Controls.Add(Me.lblPrinterTypeValue)
        Me.fraId.Controls.Add(Me.lblCodeValue)
        Me.fraId.Controls.Add(Me.lblPrinter)
        Me.fraId.Controls.Add(Me.lblCode)
        Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraId.Location = New System.Drawing.Point(12, 8)
        Me.fraId.Name = "fraId"
        Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraId.Size = New System.Drawing.Size(741, 70)
        Me.fraId.TabIndex = 0
        Me.fraId.TabStop = False
        Me.fraId.Text = "Identify"
        Me.fraId.UseCompatibleTextRendering = True
        '
        'picBG
        '
        Me.picBG.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picBG.BackColor = System.Drawing.SystemColors.Control
        Me.picBG.Cursor = System.Windows.Forms.Cursors.Default
        Me.picBG.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picBG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picBG.Image = CType(resources.GetObject("picBG.Image"), System.Drawing.Image)
        Me.picBG.Location = New System.Drawing.Point(702, 24)
        Me.picBG.Name = "picBG"
        Me.picBG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picBG.Size = New System.Drawing.Size(32, 32)
        Me.picBG.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picBG.TabIndex = 9
        Me.picBG.TabStop = False
        '
        'lblCompanyCodeValue
        '
        Me.lblCompanyCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompanyCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompanyCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCompanyCodeValue.Location = New System.Drawing.Point(540, 32)
        Me.lblCompanyCodeValue.Name = "lblCompanyCodeValue"
        Me.lblCompanyCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyCodeValue.Size = New System.Drawing.Size(77, 21)
        Me.lblCompanyCodeValue.TabIndex = 5
        Me.lblCompanyCodeValue.Text = "CompanyCode"
        '
        'lblCompanyCode
        '
        Me.lblCompanyCode.AutoSize = True
        Me.lblCompanyCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompanyCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompanyCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompanyCode.Location = New System.Drawing.Point(435, 32)
        Me.lblCompanyCode.Name = "lblCompanyCode"
        Me.lblCompanyCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyCode.Size = New System.Drawing.Size(99, 16)
        Me.lblCompanyCode.TabIndex = 4
        Me.lblCompanyCode.Text = "CompanyCode :"
        '
        'GComboPrinter
        '
        Me.GComboPrinter.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboPrinter.BoundColumn = Nothing
        Me.GComboPrinter.BoundText = ""
        Me.GComboPrinter.DSN = Nothing
        Me.GComboPrinter.FontSize = CType(10, Short)
        Me.GComboPrinter.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboPrinter.GEnabled = True
        Me.GComboPrinter.ListField = Nothing
        Me.GComboPrinter.Location = New System.Drawing.Point(233, 28)
        Me.GComboPrinter.Mask = Nothing
        Me.GComboPrinter.MaxLength = CType(0, Short)
        Me.GComboPrinter.Name = "GComboPrinter"
        Me.GComboPrinter.SelectedIndex = -1
        Me.GComboPrinter.Size = New System.Drawing.Size(184, 24)
        Me.GComboPrinter.SQL = Nothing
        Me.GComboPrinter.TabIndex = 3
        Me.GComboPrinter.Tabul = True
        Me.GComboPrinter.TextProportion = 0.16
        Me.GComboPrinter.UpperLower = True
        Me.GComboPrinter.VisibleText = False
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
        Me.mskCode.Location = New System.Drawing.Point(74, 28)
        Me.mskCode.Mask = "AAAAA"
        Me.mskCode.MaxLength = CType(0, Short)
        Me.mskCode.Name = "mskCode"
        Me.mskCode.PasswordChar = Nothing
        Me.mskCode.PromptInclude = False
        Me.mskCode.Size = New System.Drawing.Size(73, 23)
        Me.mskCode.TabIndex = 1
        Me.mskCode.UpperLower = False
        '
        'lblPrinterTypeValue
        '
        Me.lblPrinterTypeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblPrinterTypeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPrinterTypeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrinterTypeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblPrinterTypeValue.Location = New System.Drawing.Point(253, 30)
        Me.lblPrinterTypeValue.Name = "lblPrinterTypeValue"
        Me.lblPrinterTypeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPrinterTypeValue.Size = New System.Drawing.Size(77, 21)
        Me.lblPrinterTypeValue.TabIndex = 11
        Me.lblPrinterTypeValue.Text = "code"
        '
        'lblCodeValue
        '
        Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCodeValue.Location = New System.Drawing.Point(70, 31)
        Me.lblCodeValue.Name = "lblCodeValue"
        Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodeValue.Size = New System.Drawing.Size(77, 21)
        Me.lblCodeValue.TabIndex = 10
        Me.lblCodeValue.Text = "code"
        '
        'lblPrinter
        '
        Me.lblPrinter.AutoSize = True
        Me.lblPrinter.BackColor = System.Drawing.SystemColors.Control
        Me.lblPrinter.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPrinter.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrinter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPrinter.Location = New System.Drawing.Point(156, 31)
        Me.lblPrinter.Name = "lblPrinter"
        Me.lblPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPrinter.Size = New System.Drawing.Size(71, 16)
        Me.lblPrinter.TabIndex = 2
        Me.lblPrinter.Text = "&Emettrice :"
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCode.Location = New System.Drawing.Point(8, 32)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCode.Size = New System.Drawing.Size(45, 16)
        Me.lblCode.TabIndex = 0
        Me.lblCode.Text = "&Kode :"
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
        Me.mskLabel.Location = New System.Drawing.Point(85, 103)
        Me.mskLabel.Mask = Nothing
        Me.mskLabel.MaxLength = CType(64, Short)
        Me.mskLabel.Name = "mskLabel"
        Me.mskLabel.PasswordChar = Nothing
        Me.mskLabel.PromptInclude = False
        Me.mskLabel.Size = New System.Drawing.Size(611, 23)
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
        Me.lblLabel.Location = New System.Drawing.Point(20, 104)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel.Size = New System.Drawing.Size(49, 16)
        Me.lblLabel.TabIndex = 1
        Me.lblLabel.Text = "&Libellé:"
        '
        'mdiBackground
        '
        Me.AcceptButton = Me.cmdOK
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(762, 428)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fraId)
        Me.Controls.Add(Me.mskLabel)
        Me.Controls.Add(Me.lblLabel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 27)
        Me.MinimumSize = New System.Drawing.Size(505, 206)
        Me.Name = "mdiBackground"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Background - new or code"
        Me.fraId.ResumeLayout(False)
        Me.fraId.PerformLayout()
        CType(Me.picBG, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboPrinter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class

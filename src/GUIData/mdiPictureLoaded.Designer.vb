Partial Class mdiPictureLoaded
	Inherits System.Windows.Forms.Form
	
	'Form overrides dispose to clean up the component list.
	
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents picPL As System.Windows.Forms.PictureBox
	Public WithEvents GComboPrinter As GXCombo.GCombo
	Public WithEvents mskCode As GXMask.GMask
	Public WithEvents lblCode As System.Windows.Forms.Label
	Public WithEvents lblPrinter As System.Windows.Forms.Label
	Public WithEvents lblCodeValue As System.Windows.Forms.Label
	Public WithEvents lblPrinterTypeValue As System.Windows.Forms.Label
	Public WithEvents fraId As System.Windows.Forms.GroupBox
	Public WithEvents mskLabel As GXMask.GMask
	Public WithEvents lblCompanyCode As System.Windows.Forms.Label
	Public WithEvents lblCompanyCodeValue As System.Windows.Forms.Label
	Public WithEvents lblLabel As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiPictureLoaded))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.fraId = New System.Windows.Forms.GroupBox()
        Me.GComboPrinter = New GXCombo.GCombo()
        Me.lblCompanyCodeValue = New System.Windows.Forms.Label()
        Me.picPL = New System.Windows.Forms.PictureBox()
        Me.mskCode = New GXMask.GMask()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.lblPrinter = New System.Windows.Forms.Label()
        Me.lblCodeValue = New System.Windows.Forms.Label()
        Me.lblPrinterTypeValue = New System.Windows.Forms.Label()
        Me.lblCompanyCode = New System.Windows.Forms.Label()
        Me.mskLabel = New GXMask.GMask()
        Me.lblLabel = New System.Windows.Forms.Label()
        Me.fraId.SuspendLayout()
        CType(Me.GComboPrinter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(610, 304)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 3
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
        Me.cmdCancel.Location = New System.Drawing.Point(697, 304)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 4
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
        Me.cmdHelp.Location = New System.Drawing.Point(784, 304)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Text = "A&ide"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'fraId
        '
        Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraId.BackColor = System.Drawing.SystemColors.Control
        Me.fraId.Controls.Add(Me.GComboPrinter)
        Me.fraId.Controls.Add(Me.lblCompanyCodeValue)
        Me.fraId.Controls.Add(Me.picPL)
        Me.fraId.Controls.Add(Me.mskCode)
        Me.fraId.Controls.Add(Me.lblCode)
        Me.fraId.Controls.Add(Me.lblPrinter)
        Me.fraId.Controls.Add(Me.lblCodeValue)
        Me.fraId.Controls.Add(Me.lblPrinterTypeValue)
        Me.fraId.Controls.Add(Me.lblCompanyCode)
        Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraId.Location = New System.Drawing.Point(8, 8)
        Me.fraId.Name = "fraId"
        Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraId.Size = New System.Drawing.Size(856, 70)
        Me.fraId.TabIndex = 0
        Me.fraId.TabStop = False
        Me.fraId.Text = "Identify"
        Me.fraId.UseCompatibleTextRendering = True
        '
        'GComboPrinter
        '
        Me.GComboPrinter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboPrinter.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboPrinter.BoundColumn = Nothing
        Me.GComboPrinter.BoundText = ""
        Me.GComboPrinter.DSN = Nothing
        Me.GComboPrinter.FontSize = CType(10, Short)
        Me.GComboPrinter.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboPrinter.GEnabled = True
        Me.GComboPrinter.ListField = Nothing
        Me.GComboPrinter.Location = New System.Drawing.Point(245, 28)
        Me.GComboPrinter.Mask = Nothing
        Me.GComboPrinter.MaxLength = CType(0, Short)
        Me.GComboPrinter.Name = "GComboPrinter"
        Me.GComboPrinter.SelectedIndex = -1
        Me.GComboPrinter.Size = New System.Drawing.Size(540, 24)
        Me.GComboPrinter.SQL = Nothing
        Me.GComboPrinter.TabIndex = 5
        Me.GComboPrinter.Tabul = True
        Me.GComboPrinter.TextProportion = 0.16R
        Me.GComboPrinter.UpperLower = True
        Me.GComboPrinter.VisibleText = False
        '
        'lblCompanyCodeValue
        '
        Me.lblCompanyCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompanyCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompanyCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCompanyCodeValue.Location = New System.Drawing.Point(508, 31)
        Me.lblCompanyCodeValue.Name = "lblCompanyCodeValue"
        Me.lblCompanyCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyCodeValue.Size = New System.Drawing.Size(77, 16)
        Me.lblCompanyCodeValue.TabIndex = 3
        Me.lblCompanyCodeValue.Text = "CompanyCode"
        '
        'picPL
        '
        Me.picPL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picPL.BackColor = System.Drawing.SystemColors.Control
        Me.picPL.Cursor = System.Windows.Forms.Cursors.Default
        Me.picPL.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picPL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picPL.Image = CType(resources.GetObject("picPL.Image"), System.Drawing.Image)
        Me.picPL.Location = New System.Drawing.Point(807, 22)
        Me.picPL.Name = "picPL"
        Me.picPL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picPL.Size = New System.Drawing.Size(32, 32)
        Me.picPL.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picPL.TabIndex = 10
        Me.picPL.TabStop = False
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
        Me.mskCode.Location = New System.Drawing.Point(80, 29)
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
        Me.lblCode.Location = New System.Drawing.Point(8, 32)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCode.Size = New System.Drawing.Size(45, 16)
        Me.lblCode.TabIndex = 0
        Me.lblCode.Text = "&Kode :"
        '
        'lblPrinter
        '
        Me.lblPrinter.AutoSize = True
        Me.lblPrinter.BackColor = System.Drawing.SystemColors.Control
        Me.lblPrinter.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPrinter.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrinter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPrinter.Location = New System.Drawing.Point(168, 31)
        Me.lblPrinter.Name = "lblPrinter"
        Me.lblPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPrinter.Size = New System.Drawing.Size(71, 16)
        Me.lblPrinter.TabIndex = 4
        Me.lblPrinter.Text = "&Emettrice :"
        '
        'lblCodeValue
        '
        Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCodeValue.Location = New System.Drawing.Point(76, 32)
        Me.lblCodeValue.Name = "lblCodeValue"
        Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodeValue.Size = New System.Drawing.Size(77, 16)
        Me.lblCodeValue.TabIndex = 6
        Me.lblCodeValue.Text = "code"
        '
        'lblPrinterTypeValue
        '
        Me.lblPrinterTypeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblPrinterTypeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPrinterTypeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrinterTypeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblPrinterTypeValue.Location = New System.Drawing.Point(248, 31)
        Me.lblPrinterTypeValue.Name = "lblPrinterTypeValue"
        Me.lblPrinterTypeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPrinterTypeValue.Size = New System.Drawing.Size(152, 21)
        Me.lblPrinterTypeValue.TabIndex = 7
        Me.lblPrinterTypeValue.Text = "code"
        '
        'lblCompanyCode
        '
        Me.lblCompanyCode.AutoSize = True
        Me.lblCompanyCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompanyCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompanyCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompanyCode.Location = New System.Drawing.Point(403, 31)
        Me.lblCompanyCode.Name = "lblCompanyCode"
        Me.lblCompanyCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyCode.Size = New System.Drawing.Size(99, 16)
        Me.lblCompanyCode.TabIndex = 2
        Me.lblCompanyCode.Text = "CompanyCode :"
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
        Me.mskLabel.Location = New System.Drawing.Point(87, 98)
        Me.mskLabel.Mask = Nothing
        Me.mskLabel.MaxLength = CType(64, Short)
        Me.mskLabel.Name = "mskLabel"
        Me.mskLabel.PasswordChar = Nothing
        Me.mskLabel.PromptInclude = False
        Me.mskLabel.Size = New System.Drawing.Size(706, 23)
        Me.mskLabel.TabIndex = 2
        Me.mskLabel.UpperLower = True
        '
        'lblLabel
        '
        Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel.Location = New System.Drawing.Point(15, 100)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel.Size = New System.Drawing.Size(56, 21)
        Me.lblLabel.TabIndex = 1
        Me.lblLabel.Text = "&Label :"
        '
        'mdiPictureLoaded
        '
        Me.AcceptButton = Me.cmdOK
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(873, 343)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.fraId)
        Me.Controls.Add(Me.mskLabel)
        Me.Controls.Add(Me.lblLabel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MinimumSize = New System.Drawing.Size(513, 210)
        Me.Name = "mdiPictureLoaded"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PictureLoaded - new or code"
        Me.fraId.ResumeLayout(False)
        Me.fraId.PerformLayout()
        CType(Me.GComboPrinter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class

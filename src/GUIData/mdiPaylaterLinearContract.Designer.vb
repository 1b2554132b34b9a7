<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mdiPaylaterLinearContract
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiPaylaterLinearContract))
		Me.fraId = New System.Windows.Forms.GroupBox
		Me.lblCompanyCodeValue = New System.Windows.Forms.Label
		Me.lblCompanyCode = New System.Windows.Forms.Label
		Me.picPT = New System.Windows.Forms.PictureBox
		Me.mskCode = New GXMask.GMask
		Me.lblCode = New System.Windows.Forms.Label
		Me.lblCodevalue = New System.Windows.Forms.Label
		Me.cmdOk = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdHelp = New System.Windows.Forms.Button
		Me.mskLabel = New GXMask.GMask
		Me.lblLabel = New System.Windows.Forms.Label
		Me.GcmbDefaultTicket = New GXComboBox.GComboBox
		Me.lblDefaultTicket = New System.Windows.Forms.Label
		Me.GcmbMaxTicket = New GXComboBox.GComboBox
		Me.lblMaxTicket = New System.Windows.Forms.Label
		Me.fraId.SuspendLayout()
		CType(Me.picPT, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GcmbDefaultTicket, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GcmbMaxTicket, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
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
		Me.fraId.Controls.Add(Me.lblCodevalue)
		Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraId.Location = New System.Drawing.Point(8, 6)
		Me.fraId.Name = "fraId"
		Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraId.Size = New System.Drawing.Size(864, 53)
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
		Me.lblCompanyCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblCompanyCodeValue.Location = New System.Drawing.Point(437, 23)
		Me.lblCompanyCodeValue.Name = "lblCompanyCodeValue"
		Me.lblCompanyCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCompanyCodeValue.Size = New System.Drawing.Size(77, 16)
		Me.lblCompanyCodeValue.TabIndex = 4
		Me.lblCompanyCodeValue.Text = "companyCode"
		'
		'lblCompanyCode
		'
		Me.lblCompanyCode.AutoSize = True
		Me.lblCompanyCode.BackColor = System.Drawing.SystemColors.Control
		Me.lblCompanyCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCompanyCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCompanyCode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCompanyCode.Location = New System.Drawing.Point(332, 23)
		Me.lblCompanyCode.Name = "lblCompanyCode"
		Me.lblCompanyCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCompanyCode.Size = New System.Drawing.Size(99, 16)
		Me.lblCompanyCode.TabIndex = 3
		Me.lblCompanyCode.Text = "CompanyCode :"
		'
		'picPT
		'
		Me.picPT.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
		Me.picPT.BackColor = System.Drawing.SystemColors.Control
		Me.picPT.Cursor = System.Windows.Forms.Cursors.Default
		Me.picPT.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picPT.ForeColor = System.Drawing.SystemColors.ControlText
		Me.picPT.Image = CType(resources.GetObject("picPT.Image"), System.Drawing.Image)
		Me.picPT.Location = New System.Drawing.Point(823, 15)
		Me.picPT.Name = "picPT"
		Me.picPT.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picPT.Size = New System.Drawing.Size(32, 32)
		Me.picPT.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.picPT.TabIndex = 4
		Me.picPT.TabStop = False
		'
		'mskCode
		'
		Me.mskCode.BackColor = System.Drawing.SystemColors.Window
		Me.mskCode.BorderStyle = 1
		Me.mskCode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskCode.FontBold = False
		Me.mskCode.FontSize = CType(10, Short)
		Me.mskCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.mskCode.GEnabled = True
		Me.mskCode.Location = New System.Drawing.Point(75, 20)
		Me.mskCode.Mask = "AAAAA"
		Me.mskCode.MaxLength = 0
		Me.mskCode.Name = "mskCode"
		Me.mskCode.PasswordChar = Nothing
		Me.mskCode.PromptInclude = False
		Me.mskCode.Size = New System.Drawing.Size(69, 23)
		Me.mskCode.TabIndex = 2
		Me.mskCode.UpperLower = False
		'
		'lblCode
		'
		Me.lblCode.AutoSize = True
		Me.lblCode.BackColor = System.Drawing.SystemColors.Control
		Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCode.Location = New System.Drawing.Point(17, 23)
		Me.lblCode.Name = "lblCode"
		Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCode.Size = New System.Drawing.Size(46, 16)
		Me.lblCode.TabIndex = 0
		Me.lblCode.Text = "Code :"
		'
		'lblCodevalue
		'
		Me.lblCodevalue.AutoSize = True
		Me.lblCodevalue.BackColor = System.Drawing.SystemColors.Control
		Me.lblCodevalue.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCodevalue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCodevalue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblCodevalue.Location = New System.Drawing.Point(79, 24)
		Me.lblCodevalue.Name = "lblCodevalue"
		Me.lblCodevalue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCodevalue.Size = New System.Drawing.Size(40, 16)
		Me.lblCodevalue.TabIndex = 1
		Me.lblCodevalue.Text = "Code"
		'
		'cmdOk
		'
		Me.cmdOk.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
		Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOk.Enabled = False
		Me.cmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOk.Location = New System.Drawing.Point(618, 323)
		Me.cmdOk.Name = "cmdOk"
		Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOk.Size = New System.Drawing.Size(80, 27)
		Me.cmdOk.TabIndex = 7
		Me.cmdOk.Text = "&OK"
		Me.cmdOk.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(705, 323)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
		Me.cmdCancel.TabIndex = 8
		Me.cmdCancel.Text = "&Annuler"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdHelp
		'
		Me.cmdHelp.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
		Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdHelp.Enabled = False
		Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdHelp.Location = New System.Drawing.Point(792, 323)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
		Me.cmdHelp.TabIndex = 9
		Me.cmdHelp.Text = "A&ide"
		Me.cmdHelp.UseVisualStyleBackColor = True
		'
		'mskLabel
		'
		Me.mskLabel.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left _
					Or System.Windows.Forms.AnchorStyles.Right)
		Me.mskLabel.BackColor = System.Drawing.SystemColors.Window
		Me.mskLabel.BorderStyle = 1
		Me.mskLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskLabel.FontBold = False
		Me.mskLabel.FontSize = CType(10, Short)
		Me.mskLabel.GEnabled = True
		Me.mskLabel.Location = New System.Drawing.Point(225, 70)
		Me.mskLabel.Mask = Nothing
		Me.mskLabel.MaxLength = 64
		Me.mskLabel.Name = "mskLabel"
		Me.mskLabel.PasswordChar = Nothing
		Me.mskLabel.PromptInclude = False
		Me.mskLabel.Size = New System.Drawing.Size(647, 23)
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
		Me.lblLabel.Location = New System.Drawing.Point(24, 73)
		Me.lblLabel.Name = "lblLabel"
		Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabel.Size = New System.Drawing.Size(53, 16)
		Me.lblLabel.TabIndex = 1
		Me.lblLabel.Text = "&Libellé :"
		'
		'GcmbDefaultTicket
		'
		Me.GcmbDefaultTicket.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
	Or System.Windows.Forms.AnchorStyles.Right
		Me.GcmbDefaultTicket.BackColor = System.Drawing.SystemColors.Window
		Me.GcmbDefaultTicket.FontSize = CType(10, Short)
		Me.GcmbDefaultTicket.GEnabled = True
		Me.GcmbDefaultTicket.Location = New System.Drawing.Point(225, 112)
		Me.GcmbDefaultTicket.Mask = Nothing
		Me.GcmbDefaultTicket.MaxLength = 7
		Me.GcmbDefaultTicket.Name = "GcmbDefaultTicket"
		Me.GcmbDefaultTicket.SelectedIndex = -1
		Me.GcmbDefaultTicket.SelectedItem = Nothing
		Me.GcmbDefaultTicket.Size = New System.Drawing.Size(647, 25)
		Me.GcmbDefaultTicket.TabIndex = 4
		Me.GcmbDefaultTicket.Tabul = True
		Me.GcmbDefaultTicket.TextProportion = 0.16
		Me.GcmbDefaultTicket.UpperLower = False
		Me.GcmbDefaultTicket.VisibleText = True
		'
		'lblDefaultTicket
		'
		Me.lblDefaultTicket.AutoSize = True
		Me.lblDefaultTicket.BackColor = System.Drawing.SystemColors.Control
		Me.lblDefaultTicket.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDefaultTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDefaultTicket.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDefaultTicket.Location = New System.Drawing.Point(24, 115)
		Me.lblDefaultTicket.Name = "lblDefaultTicket"
		Me.lblDefaultTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDefaultTicket.Size = New System.Drawing.Size(107, 16)
		Me.lblDefaultTicket.TabIndex = 3
		Me.lblDefaultTicket.Text = "Titre par défaut :"
		'
		'GcmbMaxTicket
		'
		Me.GcmbMaxTicket.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
	Or System.Windows.Forms.AnchorStyles.Right
		Me.GcmbMaxTicket.BackColor = System.Drawing.SystemColors.Window
		Me.GcmbMaxTicket.FontSize = CType(10, Short)
		Me.GcmbMaxTicket.GEnabled = True
		Me.GcmbMaxTicket.Location = New System.Drawing.Point(225, 160)
		Me.GcmbMaxTicket.Mask = Nothing
		Me.GcmbMaxTicket.MaxLength = 7
		Me.GcmbMaxTicket.Name = "GcmbMaxTicket"
		Me.GcmbMaxTicket.SelectedIndex = -1
		Me.GcmbMaxTicket.SelectedItem = Nothing
		Me.GcmbMaxTicket.Size = New System.Drawing.Size(647, 25)
		Me.GcmbMaxTicket.TabIndex = 6
		Me.GcmbMaxTicket.Tabul = True
		Me.GcmbMaxTicket.TextProportion = 0.16
		Me.GcmbMaxTicket.UpperLower = False
		Me.GcmbMaxTicket.VisibleText = True
		'
		'lblMaxTicket
		'
		Me.lblMaxTicket.AutoSize = True
		Me.lblMaxTicket.BackColor = System.Drawing.SystemColors.Control
		Me.lblMaxTicket.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMaxTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMaxTicket.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMaxTicket.Location = New System.Drawing.Point(25, 163)
		Me.lblMaxTicket.Name = "lblMaxTicket"
		Me.lblMaxTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMaxTicket.Size = New System.Drawing.Size(104, 16)
		Me.lblMaxTicket.TabIndex = 5
		Me.lblMaxTicket.Text = "Titre maximum :"
		'
		'mdiPaylaterLinearContract
		'
		Me.AcceptButton = Me.cmdOk
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(884, 362)
		Me.Controls.Add(Me.GcmbMaxTicket)
		Me.Controls.Add(Me.lblMaxTicket)
		Me.Controls.Add(Me.GcmbDefaultTicket)
		Me.Controls.Add(Me.fraId)
		Me.Controls.Add(Me.lblDefaultTicket)
		Me.Controls.Add(Me.cmdOk)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdHelp)
		Me.Controls.Add(Me.mskLabel)
		Me.Controls.Add(Me.lblLabel)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 32)
		Me.MinimumSize = New System.Drawing.Size(738, 263)
		Me.Name = "mdiPaylaterLinearContract"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.Text = "mdiPaylaterLinearContract"
		Me.fraId.ResumeLayout(False)
		Me.fraId.PerformLayout()
		CType(Me.picPT, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GcmbDefaultTicket, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GcmbMaxTicket, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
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
    Public WithEvents picPT As System.Windows.Forms.PictureBox
    Public WithEvents mskCode As GXMask.GMask
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents lblCodevalue As System.Windows.Forms.Label
    Public WithEvents fraId As System.Windows.Forms.GroupBox
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents mskLabel As GXMask.GMask
    Public WithEvents lblCompanyCode As System.Windows.Forms.Label
    Public WithEvents lblCompanyCodeValue As System.Windows.Forms.Label
    Public WithEvents GcmbDefaultTicket As GXComboBox.GComboBox
    Public WithEvents lblDefaultTicket As System.Windows.Forms.Label
    Public WithEvents GcmbMaxTicket As GXComboBox.GComboBox
    Public WithEvents lblMaxTicket As System.Windows.Forms.Label
    Public WithEvents lblLabel As System.Windows.Forms.Label
#End Region
End Class

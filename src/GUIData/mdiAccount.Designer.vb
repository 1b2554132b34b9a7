Partial Class mdiAccount
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiAccount))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtLabel = New System.Windows.Forms.TextBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.fraId = New System.Windows.Forms.GroupBox()
        Me.lblCompanyCodeValue = New System.Windows.Forms.Label()
        Me.lblCompanyCode = New System.Windows.Forms.Label()
        Me.picSnow = New System.Windows.Forms.PictureBox()
        Me.mskCode = New GXMask.GMask()
        Me.lblCodeValue = New System.Windows.Forms.Label()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.fraKey = New System.Windows.Forms.GroupBox()
        Me._GMaskK_9 = New GXMask.GMask()
        Me._GMaskK_8 = New GXMask.GMask()
        Me._GMaskK_1 = New GXMask.GMask()
        Me._GMaskK_7 = New GXMask.GMask()
        Me._GMaskK_6 = New GXMask.GMask()
        Me._GMaskK_5 = New GXMask.GMask()
        Me._GMaskK_4 = New GXMask.GMask()
        Me._GMaskK_3 = New GXMask.GMask()
        Me._GMaskK_2 = New GXMask.GMask()
        Me.ComboLand = New System.Windows.Forms.ComboBox()
        Me.lblLand = New System.Windows.Forms.Label()
        Me.lblKey = New System.Windows.Forms.Label()
        Me.lblLabel = New System.Windows.Forms.Label()
        Me.fraBank = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.mskBankTown = New GXMask.GMask()
        Me.lblbankTown = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.mskBankCountry = New GXMask.GMask()
        Me.lblBankCountry = New System.Windows.Forms.Label()
        Me.mskBankPostCode = New GXMask.GMask()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.mskBankBIC = New GXMask.GMask()
        Me.lblBankBIC = New System.Windows.Forms.Label()
        Me.mskBankName = New GXMask.GMask()
        Me.mskBankAddress1 = New GXMask.GMask()
        Me.mskBankAddress2 = New GXMask.GMask()
        Me.lblBankPost = New System.Windows.Forms.Label()
        Me.lblBankAddress = New System.Windows.Forms.Label()
        Me.lblBankName = New System.Windows.Forms.Label()
        Me.fraId.SuspendLayout()
        CType(Me.picSnow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraKey.SuspendLayout()
        CType(Me._GMaskK_9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._GMaskK_8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._GMaskK_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._GMaskK_7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._GMaskK_6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._GMaskK_5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._GMaskK_4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._GMaskK_3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._GMaskK_2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraBank.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.mskBankTown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.mskBankCountry, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskBankPostCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.mskBankBIC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskBankName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskBankAddress1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskBankAddress2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtLabel
        '
        Me.txtLabel.AcceptsReturn = True
        Me.txtLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLabel.BackColor = System.Drawing.SystemColors.Window
        Me.txtLabel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLabel.Location = New System.Drawing.Point(103, 76)
        Me.txtLabel.MaxLength = 255
        Me.txtLabel.Name = "txtLabel"
        Me.txtLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLabel.Size = New System.Drawing.Size(891, 23)
        Me.txtLabel.TabIndex = 2
        Me.txtLabel.WordWrap = False
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(914, 650)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 7
        Me.cmdHelp.Text = "cmdHelp"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(743, 650)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "cmdOK"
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
        Me.cmdCancel.Location = New System.Drawing.Point(828, 650)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'fraId
        '
        Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraId.BackColor = System.Drawing.SystemColors.Control
        Me.fraId.Controls.Add(Me.lblCompanyCodeValue)
        Me.fraId.Controls.Add(Me.lblCompanyCode)
        Me.fraId.Controls.Add(Me.picSnow)
        Me.fraId.Controls.Add(Me.mskCode)
        Me.fraId.Controls.Add(Me.lblCodeValue)
        Me.fraId.Controls.Add(Me.lblCode)
        Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraId.Location = New System.Drawing.Point(14, 8)
        Me.fraId.Name = "fraId"
        Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraId.Size = New System.Drawing.Size(980, 57)
        Me.fraId.TabIndex = 0
        Me.fraId.TabStop = False
        Me.fraId.Text = "fraId"
        Me.fraId.UseCompatibleTextRendering = True
        '
        'lblCompanyCodeValue
        '
        Me.lblCompanyCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompanyCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompanyCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCompanyCodeValue.Location = New System.Drawing.Point(411, 24)
        Me.lblCompanyCodeValue.Name = "lblCompanyCodeValue"
        Me.lblCompanyCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyCodeValue.Size = New System.Drawing.Size(77, 21)
        Me.lblCompanyCodeValue.TabIndex = 4
        Me.lblCompanyCodeValue.Text = "CompanyCode"
        '
        'lblCompanyCode
        '
        Me.lblCompanyCode.AutoSize = True
        Me.lblCompanyCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompanyCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompanyCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompanyCode.Location = New System.Drawing.Point(293, 24)
        Me.lblCompanyCode.Name = "lblCompanyCode"
        Me.lblCompanyCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyCode.Size = New System.Drawing.Size(112, 16)
        Me.lblCompanyCode.TabIndex = 3
        Me.lblCompanyCode.Text = "lblCompanyCode :"
        '
        'picSnow
        '
        Me.picSnow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picSnow.Cursor = System.Windows.Forms.Cursors.Default
        Me.picSnow.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picSnow.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picSnow.Image = CType(resources.GetObject("picSnow.Image"), System.Drawing.Image)
        Me.picSnow.Location = New System.Drawing.Point(936, 18)
        Me.picSnow.Name = "picSnow"
        Me.picSnow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picSnow.Size = New System.Drawing.Size(32, 32)
        Me.picSnow.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picSnow.TabIndex = 3
        Me.picSnow.TabStop = False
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
        Me.mskCode.Location = New System.Drawing.Point(88, 22)
        Me.mskCode.Mask = "AAAAA"
        Me.mskCode.MaxLength = CType(0, Short)
        Me.mskCode.Name = "mskCode"
        Me.mskCode.PasswordChar = Nothing
        Me.mskCode.PromptInclude = False
        Me.mskCode.Size = New System.Drawing.Size(73, 23)
        Me.mskCode.TabIndex = 1
        Me.mskCode.UpperLower = False
        '
        'lblCodeValue
        '
        Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCodeValue.Location = New System.Drawing.Point(88, 24)
        Me.lblCodeValue.Name = "lblCodeValue"
        Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodeValue.Size = New System.Drawing.Size(77, 21)
        Me.lblCodeValue.TabIndex = 2
        Me.lblCodeValue.Text = "code"
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCode.Location = New System.Drawing.Point(16, 24)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCode.Size = New System.Drawing.Size(59, 16)
        Me.lblCode.TabIndex = 0
        Me.lblCode.Text = "lblCode :"
        '
        'fraKey
        '
        Me.fraKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraKey.BackColor = System.Drawing.SystemColors.Control
        Me.fraKey.Controls.Add(Me._GMaskK_9)
        Me.fraKey.Controls.Add(Me._GMaskK_8)
        Me.fraKey.Controls.Add(Me._GMaskK_1)
        Me.fraKey.Controls.Add(Me._GMaskK_7)
        Me.fraKey.Controls.Add(Me._GMaskK_6)
        Me.fraKey.Controls.Add(Me._GMaskK_5)
        Me.fraKey.Controls.Add(Me._GMaskK_4)
        Me.fraKey.Controls.Add(Me._GMaskK_3)
        Me.fraKey.Controls.Add(Me._GMaskK_2)
        Me.fraKey.Controls.Add(Me.ComboLand)
        Me.fraKey.Controls.Add(Me.lblLand)
        Me.fraKey.Controls.Add(Me.lblKey)
        Me.fraKey.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraKey.Location = New System.Drawing.Point(14, 132)
        Me.fraKey.Name = "fraKey"
        Me.fraKey.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraKey.Size = New System.Drawing.Size(980, 124)
        Me.fraKey.TabIndex = 3
        Me.fraKey.TabStop = False
        Me.fraKey.Text = "fraKey"
        Me.fraKey.UseCompatibleTextRendering = True
        '
        '_GMaskK_9
        '
        Me._GMaskK_9.BackColor = System.Drawing.SystemColors.Window
        Me._GMaskK_9.BorderStyle = CType(1, Short)
        Me._GMaskK_9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._GMaskK_9.FontBold = False
        Me._GMaskK_9.FontSize = CType(10, Short)
        Me._GMaskK_9.GEnabled = True
        Me._GMaskK_9.Location = New System.Drawing.Point(536, 79)
        Me._GMaskK_9.Mask = Nothing
        Me._GMaskK_9.MaxLength = CType(2, Short)
        Me._GMaskK_9.Name = "_GMaskK_9"
        Me._GMaskK_9.PasswordChar = Nothing
        Me._GMaskK_9.PromptInclude = False
        Me._GMaskK_9.Size = New System.Drawing.Size(25, 23)
        Me._GMaskK_9.TabIndex = 11
        Me._GMaskK_9.UpperLower = False
        '
        '_GMaskK_8
        '
        Me._GMaskK_8.BackColor = System.Drawing.SystemColors.Window
        Me._GMaskK_8.BorderStyle = CType(1, Short)
        Me._GMaskK_8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._GMaskK_8.FontBold = False
        Me._GMaskK_8.FontSize = CType(10, Short)
        Me._GMaskK_8.GEnabled = True
        Me._GMaskK_8.Location = New System.Drawing.Point(480, 79)
        Me._GMaskK_8.Mask = Nothing
        Me._GMaskK_8.MaxLength = CType(4, Short)
        Me._GMaskK_8.Name = "_GMaskK_8"
        Me._GMaskK_8.PasswordChar = Nothing
        Me._GMaskK_8.PromptInclude = False
        Me._GMaskK_8.Size = New System.Drawing.Size(49, 23)
        Me._GMaskK_8.TabIndex = 10
        Me._GMaskK_8.UpperLower = False
        '
        '_GMaskK_1
        '
        Me._GMaskK_1.BackColor = System.Drawing.SystemColors.Window
        Me._GMaskK_1.BorderStyle = CType(1, Short)
        Me._GMaskK_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._GMaskK_1.FontBold = False
        Me._GMaskK_1.FontSize = CType(10, Short)
        Me._GMaskK_1.GEnabled = True
        Me._GMaskK_1.Location = New System.Drawing.Point(88, 79)
        Me._GMaskK_1.Mask = Nothing
        Me._GMaskK_1.MaxLength = CType(4, Short)
        Me._GMaskK_1.Name = "_GMaskK_1"
        Me._GMaskK_1.PasswordChar = Nothing
        Me._GMaskK_1.PromptInclude = False
        Me._GMaskK_1.Size = New System.Drawing.Size(49, 23)
        Me._GMaskK_1.TabIndex = 3
        Me._GMaskK_1.UpperLower = False
        '
        '_GMaskK_7
        '
        Me._GMaskK_7.BackColor = System.Drawing.SystemColors.Window
        Me._GMaskK_7.BorderStyle = CType(1, Short)
        Me._GMaskK_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._GMaskK_7.FontBold = False
        Me._GMaskK_7.FontSize = CType(10, Short)
        Me._GMaskK_7.GEnabled = True
        Me._GMaskK_7.Location = New System.Drawing.Point(424, 79)
        Me._GMaskK_7.Mask = Nothing
        Me._GMaskK_7.MaxLength = CType(4, Short)
        Me._GMaskK_7.Name = "_GMaskK_7"
        Me._GMaskK_7.PasswordChar = Nothing
        Me._GMaskK_7.PromptInclude = False
        Me._GMaskK_7.Size = New System.Drawing.Size(49, 23)
        Me._GMaskK_7.TabIndex = 9
        Me._GMaskK_7.UpperLower = False
        '
        '_GMaskK_6
        '
        Me._GMaskK_6.BackColor = System.Drawing.SystemColors.Window
        Me._GMaskK_6.BorderStyle = CType(1, Short)
        Me._GMaskK_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._GMaskK_6.FontBold = False
        Me._GMaskK_6.FontSize = CType(10, Short)
        Me._GMaskK_6.GEnabled = True
        Me._GMaskK_6.Location = New System.Drawing.Point(368, 79)
        Me._GMaskK_6.Mask = Nothing
        Me._GMaskK_6.MaxLength = CType(4, Short)
        Me._GMaskK_6.Name = "_GMaskK_6"
        Me._GMaskK_6.PasswordChar = Nothing
        Me._GMaskK_6.PromptInclude = False
        Me._GMaskK_6.Size = New System.Drawing.Size(49, 23)
        Me._GMaskK_6.TabIndex = 8
        Me._GMaskK_6.UpperLower = False
        '
        '_GMaskK_5
        '
        Me._GMaskK_5.BackColor = System.Drawing.SystemColors.Window
        Me._GMaskK_5.BorderStyle = CType(1, Short)
        Me._GMaskK_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._GMaskK_5.FontBold = False
        Me._GMaskK_5.FontSize = CType(10, Short)
        Me._GMaskK_5.GEnabled = True
        Me._GMaskK_5.Location = New System.Drawing.Point(312, 79)
        Me._GMaskK_5.Mask = Nothing
        Me._GMaskK_5.MaxLength = CType(4, Short)
        Me._GMaskK_5.Name = "_GMaskK_5"
        Me._GMaskK_5.PasswordChar = Nothing
        Me._GMaskK_5.PromptInclude = False
        Me._GMaskK_5.Size = New System.Drawing.Size(49, 23)
        Me._GMaskK_5.TabIndex = 7
        Me._GMaskK_5.UpperLower = False
        '
        '_GMaskK_4
        '
        Me._GMaskK_4.BackColor = System.Drawing.SystemColors.Window
        Me._GMaskK_4.BorderStyle = CType(1, Short)
        Me._GMaskK_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._GMaskK_4.FontBold = False
        Me._GMaskK_4.FontSize = CType(10, Short)
        Me._GMaskK_4.GEnabled = True
        Me._GMaskK_4.Location = New System.Drawing.Point(256, 79)
        Me._GMaskK_4.Mask = Nothing
        Me._GMaskK_4.MaxLength = CType(4, Short)
        Me._GMaskK_4.Name = "_GMaskK_4"
        Me._GMaskK_4.PasswordChar = Nothing
        Me._GMaskK_4.PromptInclude = False
        Me._GMaskK_4.Size = New System.Drawing.Size(49, 23)
        Me._GMaskK_4.TabIndex = 6
        Me._GMaskK_4.UpperLower = False
        '
        '_GMaskK_3
        '
        Me._GMaskK_3.BackColor = System.Drawing.SystemColors.Window
        Me._GMaskK_3.BorderStyle = CType(1, Short)
        Me._GMaskK_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._GMaskK_3.FontBold = False
        Me._GMaskK_3.FontSize = CType(10, Short)
        Me._GMaskK_3.GEnabled = True
        Me._GMaskK_3.Location = New System.Drawing.Point(200, 79)
        Me._GMaskK_3.Mask = Nothing
        Me._GMaskK_3.MaxLength = CType(4, Short)
        Me._GMaskK_3.Name = "_GMaskK_3"
        Me._GMaskK_3.PasswordChar = Nothing
        Me._GMaskK_3.PromptInclude = False
        Me._GMaskK_3.Size = New System.Drawing.Size(49, 23)
        Me._GMaskK_3.TabIndex = 5
        Me._GMaskK_3.UpperLower = False
        '
        '_GMaskK_2
        '
        Me._GMaskK_2.BackColor = System.Drawing.SystemColors.Window
        Me._GMaskK_2.BorderStyle = CType(1, Short)
        Me._GMaskK_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._GMaskK_2.FontBold = False
        Me._GMaskK_2.FontSize = CType(10, Short)
        Me._GMaskK_2.GEnabled = True
        Me._GMaskK_2.Location = New System.Drawing.Point(144, 79)
        Me._GMaskK_2.Mask = Nothing
        Me._GMaskK_2.MaxLength = CType(4, Short)
        Me._GMaskK_2.Name = "_GMaskK_2"
        Me._GMaskK_2.PasswordChar = Nothing
        Me._GMaskK_2.PromptInclude = False
        Me._GMaskK_2.Size = New System.Drawing.Size(49, 23)
        Me._GMaskK_2.TabIndex = 4
        Me._GMaskK_2.UpperLower = False
        '
        'ComboLand
        '
        Me.ComboLand.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboLand.BackColor = System.Drawing.SystemColors.Window
        Me.ComboLand.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboLand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboLand.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboLand.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboLand.Location = New System.Drawing.Point(88, 24)
        Me.ComboLand.Name = "ComboLand"
        Me.ComboLand.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboLand.Size = New System.Drawing.Size(880, 24)
        Me.ComboLand.TabIndex = 1
        '
        'lblLand
        '
        Me.lblLand.AutoSize = True
        Me.lblLand.BackColor = System.Drawing.SystemColors.Control
        Me.lblLand.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLand.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLand.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLand.Location = New System.Drawing.Point(16, 28)
        Me.lblLand.Name = "lblLand"
        Me.lblLand.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLand.Size = New System.Drawing.Size(57, 16)
        Me.lblLand.TabIndex = 0
        Me.lblLand.Text = "lblLand :"
        '
        'lblKey
        '
        Me.lblKey.AutoSize = True
        Me.lblKey.BackColor = System.Drawing.SystemColors.Control
        Me.lblKey.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblKey.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblKey.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblKey.Location = New System.Drawing.Point(16, 82)
        Me.lblKey.Name = "lblKey"
        Me.lblKey.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblKey.Size = New System.Drawing.Size(50, 16)
        Me.lblKey.TabIndex = 2
        Me.lblKey.Text = "lblKey :"
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel.Location = New System.Drawing.Point(25, 78)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel.Size = New System.Drawing.Size(63, 16)
        Me.lblLabel.TabIndex = 1
        Me.lblLabel.Text = "LblLabel :"
        '
        'fraBank
        '
        Me.fraBank.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraBank.BackColor = System.Drawing.SystemColors.Control
        Me.fraBank.Controls.Add(Me.TableLayoutPanel2)
        Me.fraBank.Controls.Add(Me.TableLayoutPanel1)
        Me.fraBank.Controls.Add(Me.mskBankAddress1)
        Me.fraBank.Controls.Add(Me.mskBankAddress2)
        Me.fraBank.Controls.Add(Me.lblBankPost)
        Me.fraBank.Controls.Add(Me.lblBankAddress)
        Me.fraBank.Controls.Add(Me.lblBankName)
        Me.fraBank.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraBank.Location = New System.Drawing.Point(14, 276)
        Me.fraBank.Name = "fraBank"
        Me.fraBank.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraBank.Size = New System.Drawing.Size(980, 225)
        Me.fraBank.TabIndex = 4
        Me.fraBank.TabStop = False
        Me.fraBank.Text = "fraBank"
        Me.fraBank.UseCompatibleTextRendering = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 34.25076!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 65.74924!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 228.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Panel2, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Panel3, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.mskBankPostCode, 0, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(85, 170)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(889, 32)
        Me.TableLayoutPanel2.TabIndex = 8
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.mskBankTown)
        Me.Panel2.Controls.Add(Me.lblbankTown)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(229, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(428, 26)
        Me.Panel2.TabIndex = 9
        '
        'mskBankTown
        '
        Me.mskBankTown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskBankTown.BackColor = System.Drawing.SystemColors.Window
        Me.mskBankTown.BorderStyle = CType(1, Short)
        Me.mskBankTown.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskBankTown.FontBold = False
        Me.mskBankTown.FontSize = CType(10, Short)
        Me.mskBankTown.GEnabled = True
        Me.mskBankTown.Location = New System.Drawing.Point(56, 2)
        Me.mskBankTown.Mask = Nothing
        Me.mskBankTown.MaxLength = CType(32, Short)
        Me.mskBankTown.Name = "mskBankTown"
        Me.mskBankTown.PasswordChar = Nothing
        Me.mskBankTown.PromptInclude = False
        Me.mskBankTown.Size = New System.Drawing.Size(370, 23)
        Me.mskBankTown.TabIndex = 10
        Me.mskBankTown.UpperLower = True
        '
        'lblbankTown
        '
        Me.lblbankTown.AutoSize = True
        Me.lblbankTown.BackColor = System.Drawing.SystemColors.Control
        Me.lblbankTown.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblbankTown.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblbankTown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblbankTown.Location = New System.Drawing.Point(3, 5)
        Me.lblbankTown.Name = "lblbankTown"
        Me.lblbankTown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblbankTown.Size = New System.Drawing.Size(89, 16)
        Me.lblbankTown.TabIndex = 9
        Me.lblbankTown.Text = "lblbankTown :"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.mskBankCountry)
        Me.Panel3.Controls.Add(Me.lblBankCountry)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(663, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(223, 26)
        Me.Panel3.TabIndex = 10
        '
        'mskBankCountry
        '
        Me.mskBankCountry.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskBankCountry.BackColor = System.Drawing.SystemColors.Window
        Me.mskBankCountry.BorderStyle = CType(1, Short)
        Me.mskBankCountry.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskBankCountry.FontBold = False
        Me.mskBankCountry.FontSize = CType(10, Short)
        Me.mskBankCountry.GEnabled = True
        Me.mskBankCountry.Location = New System.Drawing.Point(61, 2)
        Me.mskBankCountry.Mask = Nothing
        Me.mskBankCountry.MaxLength = CType(32, Short)
        Me.mskBankCountry.Name = "mskBankCountry"
        Me.mskBankCountry.PasswordChar = Nothing
        Me.mskBankCountry.PromptInclude = False
        Me.mskBankCountry.Size = New System.Drawing.Size(161, 23)
        Me.mskBankCountry.TabIndex = 12
        Me.mskBankCountry.UpperLower = True
        '
        'lblBankCountry
        '
        Me.lblBankCountry.AutoSize = True
        Me.lblBankCountry.BackColor = System.Drawing.SystemColors.Control
        Me.lblBankCountry.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBankCountry.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBankCountry.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBankCountry.Location = New System.Drawing.Point(2, 5)
        Me.lblBankCountry.Name = "lblBankCountry"
        Me.lblBankCountry.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBankCountry.Size = New System.Drawing.Size(101, 16)
        Me.lblBankCountry.TabIndex = 11
        Me.lblBankCountry.Text = "lblBankCountry :"
        '
        'mskBankPostCode
        '
        Me.mskBankPostCode.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.mskBankPostCode.BackColor = System.Drawing.SystemColors.Window
        Me.mskBankPostCode.BorderStyle = CType(1, Short)
        Me.mskBankPostCode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskBankPostCode.FontBold = False
        Me.mskBankPostCode.FontSize = CType(10, Short)
        Me.mskBankPostCode.GEnabled = True
        Me.mskBankPostCode.Location = New System.Drawing.Point(3, 4)
        Me.mskBankPostCode.Mask = Nothing
        Me.mskBankPostCode.MaxLength = CType(10, Short)
        Me.mskBankPostCode.Name = "mskBankPostCode"
        Me.mskBankPostCode.PasswordChar = Nothing
        Me.mskBankPostCode.PromptInclude = False
        Me.mskBankPostCode.Size = New System.Drawing.Size(105, 23)
        Me.mskBankPostCode.TabIndex = 8
        Me.mskBankPostCode.UpperLower = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 65.53571!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 34.46429!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.mskBankName, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(85, 26)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(889, 32)
        Me.TableLayoutPanel1.TabIndex = 8
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.mskBankBIC)
        Me.Panel1.Controls.Add(Me.lblBankBIC)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(585, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(301, 26)
        Me.Panel1.TabIndex = 2
        '
        'mskBankBIC
        '
        Me.mskBankBIC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskBankBIC.BackColor = System.Drawing.SystemColors.Window
        Me.mskBankBIC.BorderStyle = CType(1, Short)
        Me.mskBankBIC.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskBankBIC.FontBold = False
        Me.mskBankBIC.FontSize = CType(10, Short)
        Me.mskBankBIC.GEnabled = True
        Me.mskBankBIC.Location = New System.Drawing.Point(59, 2)
        Me.mskBankBIC.Mask = Nothing
        Me.mskBankBIC.MaxLength = CType(20, Short)
        Me.mskBankBIC.Name = "mskBankBIC"
        Me.mskBankBIC.PasswordChar = Nothing
        Me.mskBankBIC.PromptInclude = False
        Me.mskBankBIC.Size = New System.Drawing.Size(239, 23)
        Me.mskBankBIC.TabIndex = 3
        Me.mskBankBIC.UpperLower = True
        '
        'lblBankBIC
        '
        Me.lblBankBIC.AutoSize = True
        Me.lblBankBIC.BackColor = System.Drawing.SystemColors.Control
        Me.lblBankBIC.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBankBIC.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBankBIC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBankBIC.Location = New System.Drawing.Point(4, 4)
        Me.lblBankBIC.Name = "lblBankBIC"
        Me.lblBankBIC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBankBIC.Size = New System.Drawing.Size(76, 16)
        Me.lblBankBIC.TabIndex = 2
        Me.lblBankBIC.Text = "lblBankBIC :"
        '
        'mskBankName
        '
        Me.mskBankName.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskBankName.BackColor = System.Drawing.SystemColors.Window
        Me.mskBankName.BorderStyle = CType(1, Short)
        Me.mskBankName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskBankName.FontBold = False
        Me.mskBankName.FontSize = CType(10, Short)
        Me.mskBankName.GEnabled = True
        Me.mskBankName.Location = New System.Drawing.Point(3, 4)
        Me.mskBankName.Mask = Nothing
        Me.mskBankName.MaxLength = CType(32, Short)
        Me.mskBankName.Name = "mskBankName"
        Me.mskBankName.PasswordChar = Nothing
        Me.mskBankName.PromptInclude = False
        Me.mskBankName.Size = New System.Drawing.Size(576, 23)
        Me.mskBankName.TabIndex = 1
        Me.mskBankName.UpperLower = True
        '
        'mskBankAddress1
        '
        Me.mskBankAddress1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskBankAddress1.BackColor = System.Drawing.SystemColors.Window
        Me.mskBankAddress1.BorderStyle = CType(1, Short)
        Me.mskBankAddress1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskBankAddress1.FontBold = False
        Me.mskBankAddress1.FontSize = CType(10, Short)
        Me.mskBankAddress1.GEnabled = True
        Me.mskBankAddress1.Location = New System.Drawing.Point(87, 79)
        Me.mskBankAddress1.Mask = Nothing
        Me.mskBankAddress1.MaxLength = CType(50, Short)
        Me.mskBankAddress1.Name = "mskBankAddress1"
        Me.mskBankAddress1.PasswordChar = Nothing
        Me.mskBankAddress1.PromptInclude = False
        Me.mskBankAddress1.Size = New System.Drawing.Size(881, 23)
        Me.mskBankAddress1.TabIndex = 5
        Me.mskBankAddress1.UpperLower = True
        '
        'mskBankAddress2
        '
        Me.mskBankAddress2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskBankAddress2.BackColor = System.Drawing.SystemColors.Window
        Me.mskBankAddress2.BorderStyle = CType(1, Short)
        Me.mskBankAddress2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskBankAddress2.FontBold = False
        Me.mskBankAddress2.FontSize = CType(10, Short)
        Me.mskBankAddress2.GEnabled = True
        Me.mskBankAddress2.Location = New System.Drawing.Point(87, 122)
        Me.mskBankAddress2.Mask = Nothing
        Me.mskBankAddress2.MaxLength = CType(50, Short)
        Me.mskBankAddress2.Name = "mskBankAddress2"
        Me.mskBankAddress2.PasswordChar = Nothing
        Me.mskBankAddress2.PromptInclude = False
        Me.mskBankAddress2.Size = New System.Drawing.Size(881, 23)
        Me.mskBankAddress2.TabIndex = 6
        Me.mskBankAddress2.UpperLower = True
        '
        'lblBankPost
        '
        Me.lblBankPost.AutoSize = True
        Me.lblBankPost.BackColor = System.Drawing.SystemColors.Control
        Me.lblBankPost.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBankPost.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBankPost.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBankPost.Location = New System.Drawing.Point(8, 178)
        Me.lblBankPost.Name = "lblBankPost"
        Me.lblBankPost.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBankPost.Size = New System.Drawing.Size(81, 16)
        Me.lblBankPost.TabIndex = 7
        Me.lblBankPost.Text = "lblBankPost :"
        '
        'lblBankAddress
        '
        Me.lblBankAddress.AutoSize = True
        Me.lblBankAddress.BackColor = System.Drawing.SystemColors.Control
        Me.lblBankAddress.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBankAddress.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBankAddress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBankAddress.Location = New System.Drawing.Point(8, 82)
        Me.lblBankAddress.Name = "lblBankAddress"
        Me.lblBankAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBankAddress.Size = New System.Drawing.Size(103, 16)
        Me.lblBankAddress.TabIndex = 4
        Me.lblBankAddress.Text = "lblBankAddress :"
        '
        'lblBankName
        '
        Me.lblBankName.AutoSize = True
        Me.lblBankName.BackColor = System.Drawing.SystemColors.Control
        Me.lblBankName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBankName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBankName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBankName.Location = New System.Drawing.Point(8, 32)
        Me.lblBankName.Name = "lblBankName"
        Me.lblBankName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBankName.Size = New System.Drawing.Size(90, 16)
        Me.lblBankName.TabIndex = 0
        Me.lblBankName.Text = "lblBankName :"
        '
        'mdiAccount
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(1007, 687)
        Me.Controls.Add(Me.fraBank)
        Me.Controls.Add(Me.txtLabel)
        Me.Controls.Add(Me.lblLabel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.fraId)
        Me.Controls.Add(Me.fraKey)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 27)
        Me.MinimumSize = New System.Drawing.Size(677, 472)
        Me.Name = "mdiAccount"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "mdiAccount"
        Me.fraId.ResumeLayout(False)
        Me.fraId.PerformLayout()
        CType(Me.picSnow, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraKey.ResumeLayout(False)
        Me.fraKey.PerformLayout()
        CType(Me._GMaskK_9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._GMaskK_8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._GMaskK_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._GMaskK_7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._GMaskK_6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._GMaskK_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._GMaskK_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._GMaskK_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._GMaskK_2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraBank.ResumeLayout(False)
        Me.fraBank.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.mskBankTown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.mskBankCountry, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskBankPostCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.mskBankBIC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskBankName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskBankAddress1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskBankAddress2, System.ComponentModel.ISupportInitialize).EndInit()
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
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents txtLabel As System.Windows.Forms.TextBox
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents picSnow As System.Windows.Forms.PictureBox
    Public WithEvents mskCode As GXMask.GMask
    Public WithEvents lblCodeValue As System.Windows.Forms.Label
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents fraId As System.Windows.Forms.GroupBox
    Public WithEvents _GMaskK_9 As GXMask.GMask
    Public WithEvents _GMaskK_8 As GXMask.GMask
    Public WithEvents _GMaskK_1 As GXMask.GMask
    Public WithEvents _GMaskK_7 As GXMask.GMask
    Public WithEvents _GMaskK_6 As GXMask.GMask
    Public WithEvents _GMaskK_5 As GXMask.GMask
    Public WithEvents _GMaskK_4 As GXMask.GMask
    Public WithEvents _GMaskK_3 As GXMask.GMask
    Public WithEvents _GMaskK_2 As GXMask.GMask
    Public WithEvents ComboLand As System.Windows.Forms.ComboBox
    Public WithEvents fraKey As System.Windows.Forms.GroupBox
    Public WithEvents fraBank As System.Windows.Forms.GroupBox
    Public WithEvents lblLand As System.Windows.Forms.Label
    Public WithEvents lblKey As System.Windows.Forms.Label
    Public WithEvents lblLabel As System.Windows.Forms.Label
    Public WithEvents mskBankCountry As GXMask.GMask
    Public WithEvents mskBankAddress1 As GXMask.GMask
    Public WithEvents mskBankAddress2 As GXMask.GMask
    Public WithEvents mskBankPostCode As GXMask.GMask
    Public WithEvents mskBankTown As GXMask.GMask
    Public WithEvents mskBankName As GXMask.GMask
    Public WithEvents mskBankBIC As GXMask.GMask
    Public WithEvents lblBankName As System.Windows.Forms.Label
    Public WithEvents lblBankCountry As System.Windows.Forms.Label
    Public WithEvents lblBankPost As System.Windows.Forms.Label
    Public WithEvents lblbankTown As System.Windows.Forms.Label
    Public WithEvents lblBankBIC As System.Windows.Forms.Label
    Public WithEvents lblCompanyCodeValue As System.Windows.Forms.Label
    Public WithEvents lblCompanyCode As System.Windows.Forms.Label
	Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Public WithEvents lblBankAddress As System.Windows.Forms.Label
#End Region 
End Class

Partial Class mdiUser
#Region "Windows Form Designer generated code "
	Private components As System.ComponentModel.IContainer

	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiUser))
		Me.cmdOk = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdHelp = New System.Windows.Forms.Button
		Me.fraId = New System.Windows.Forms.GroupBox
		Me.lstCodes = New System.Windows.Forms.ListBox
		Me.picCashier = New System.Windows.Forms.PictureBox
		Me.lblCode = New System.Windows.Forms.Label
		Me.lblCodeValue = New System.Windows.Forms.Label
		Me.tableLayoutFeatures = New System.Windows.Forms.TableLayoutPanel
		Me.chkMultiComment = New GXCheckBox.GCheckBox
		Me.mskFax = New GXMask.GMask
		Me.mskTel = New GXMask.GMask
		Me.mskLabel = New GXMask.GMask
		Me.mskSurname = New GXMask.GMask
		Me.mskPassword = New GXMask.GMask
		Me.mskPortable = New GXMask.GMask
		Me.mskJob = New GXMask.GMask
		Me.mskMail = New GXMask.GMask
		Me.lblMail = New System.Windows.Forms.Label
		Me.lblTel = New System.Windows.Forms.Label
		Me.lblFax = New System.Windows.Forms.Label
		Me.lblJob = New System.Windows.Forms.Label
		Me.lblPassword = New System.Windows.Forms.Label
		Me.lblSurname = New System.Windows.Forms.Label
		Me.lblportable = New System.Windows.Forms.Label
		Me.lblCom = New System.Windows.Forms.Label
		Me.lbllabel = New System.Windows.Forms.Label
		Me.lblProfile = New System.Windows.Forms.Label
		Me.chkMultiProfile = New GXCheckBox.GCheckBox
		Me.chkMultiName = New GXCheckBox.GCheckBox
		Me.chkMultiPassword = New GXCheckBox.GCheckBox
		Me.chkMultiJob = New GXCheckBox.GCheckBox
		Me.chkMultiPhone = New GXCheckBox.GCheckBox
		Me.chkMultiMail = New GXCheckBox.GCheckBox
		Me.chkMultiSurname = New GXCheckBox.GCheckBox
		Me.chkMultiMobile = New GXCheckBox.GCheckBox
		Me.chkMultiFax = New GXCheckBox.GCheckBox
		Me.mskComment = New GXMask.GMask
		Me.gComboProfile = New GXCombo.GCombo
		Me.groupBoxStartCash = New System.Windows.Forms.GroupBox
		Me.chkMultiStartCash = New GXCheckBox.GCheckBox
		Me.chkMultiAmountMonitoring = New GXCheckBox.GCheckBox
		Me.mskStartCash = New GXNumeric.GNumeric
		Me.chkAmountMonitoring = New System.Windows.Forms.CheckBox
		Me.LblStartCash = New System.Windows.Forms.Label
		Me.groupBoxValid = New System.Windows.Forms.GroupBox
		Me.chkMultiCalendar = New GXCheckBox.GCheckBox
		Me.chkMultiValid = New GXCheckBox.GCheckBox
		Me.chkValid = New System.Windows.Forms.CheckBox
		Me.gComboAct = New GXCombo.GCombo
		Me.lblCalact = New System.Windows.Forms.Label
		Me.groupBoxFeatures = New System.Windows.Forms.GroupBox
		Me.fraId.SuspendLayout()
		CType(Me.picCashier, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.tableLayoutFeatures.SuspendLayout()
		CType(Me.mskFax, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskTel, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskSurname, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskPassword, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskPortable, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskJob, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskMail, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskComment, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.gComboProfile, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.groupBoxStartCash.SuspendLayout()
		CType(Me.mskStartCash, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.groupBoxValid.SuspendLayout()
		CType(Me.gComboAct, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.groupBoxFeatures.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdOk
		'
		Me.cmdOk.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
		Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOk.Enabled = False
		Me.cmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOk.Location = New System.Drawing.Point(742, 700)
		Me.cmdOk.Name = "cmdOk"
		Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOk.Size = New System.Drawing.Size(80, 27)
		Me.cmdOk.TabIndex = 4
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
		Me.cmdCancel.Location = New System.Drawing.Point(829, 700)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
		Me.cmdCancel.TabIndex = 5
		Me.cmdCancel.Text = "&Annuler"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdHelp
		'
		Me.cmdHelp.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
		Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdHelp.Location = New System.Drawing.Point(916, 700)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
		Me.cmdHelp.TabIndex = 6
		Me.cmdHelp.Text = "A&ide"
		Me.cmdHelp.UseVisualStyleBackColor = True
		'
		'fraId
		'
		Me.fraId.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
		   Or System.Windows.Forms.AnchorStyles.Right))
		Me.fraId.BackColor = System.Drawing.SystemColors.Control
		Me.fraId.Controls.Add(Me.lstCodes)
		Me.fraId.Controls.Add(Me.picCashier)
		Me.fraId.Controls.Add(Me.lblCode)
		Me.fraId.Controls.Add(Me.lblCodeValue)
		Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraId.Location = New System.Drawing.Point(5, 1)
		Me.fraId.Name = "fraId"
		Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraId.Size = New System.Drawing.Size(992, 65)
		Me.fraId.TabIndex = 0
		Me.fraId.TabStop = False
		Me.fraId.Text = "Identification"
		Me.fraId.UseCompatibleTextRendering = True
		'
		'lstCodes
		'
		Me.lstCodes.BackColor = System.Drawing.SystemColors.Control
		Me.lstCodes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lstCodes.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstCodes.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstCodes.ForeColor = System.Drawing.Color.FromARGB(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lstCodes.ItemHeight = 16
		Me.lstCodes.Location = New System.Drawing.Point(119, 22)
		Me.lstCodes.Name = "lstCodes"
		Me.lstCodes.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstCodes.Size = New System.Drawing.Size(106, 34)
		Me.lstCodes.TabIndex = 2
		Me.lstCodes.TabStop = False
		'
		'picCashier
		'
		Me.picCashier.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
		Me.picCashier.BackColor = System.Drawing.SystemColors.Control
		Me.picCashier.Cursor = System.Windows.Forms.Cursors.Default
		Me.picCashier.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picCashier.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picCashier.Image = CType(resources.GetObject("picCashier.Image"), System.Drawing.Image)
		Me.picCashier.Location = New System.Drawing.Point(952, 22)
		Me.picCashier.Name = "picCashier"
		Me.picCashier.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picCashier.Size = New System.Drawing.Size(32, 32)
		Me.picCashier.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.picCashier.TabIndex = 33
		Me.picCashier.TabStop = False
		'
		'lblCode
		'
		Me.lblCode.AutoSize = True
		Me.lblCode.BackColor = System.Drawing.SystemColors.Control
		Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCode.Location = New System.Drawing.Point(13, 30)
		Me.lblCode.Name = "lblCode"
		Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCode.Size = New System.Drawing.Size(46, 16)
		Me.lblCode.TabIndex = 0
		Me.lblCode.Text = "Code :"
		'
		'lblCodeValue
		'
		Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
		Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCodeValue.ForeColor = System.Drawing.Color.FromARGB(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblCodeValue.Location = New System.Drawing.Point(116, 30)
		Me.lblCodeValue.Name = "lblCodeValue"
		Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCodeValue.Size = New System.Drawing.Size(81, 16)
		Me.lblCodeValue.TabIndex = 1
		Me.lblCodeValue.Text = "Label2"
		'
		'tableLayoutFeatures
		'
		Me.tableLayoutFeatures.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
		   Or System.Windows.Forms.AnchorStyles.Right))
		Me.tableLayoutFeatures.ColumnCount = 6
		Me.tableLayoutFeatures.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.tableLayoutFeatures.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 104.0!))
		Me.tableLayoutFeatures.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.tableLayoutFeatures.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
		Me.tableLayoutFeatures.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
		Me.tableLayoutFeatures.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.tableLayoutFeatures.Controls.Add(Me.chkMultiComment, 0, 6)
		Me.tableLayoutFeatures.Controls.Add(Me.mskFax, 5, 4)
		Me.tableLayoutFeatures.Controls.Add(Me.mskTel, 2, 4)
		Me.tableLayoutFeatures.Controls.Add(Me.mskLabel, 2, 1)
		Me.tableLayoutFeatures.Controls.Add(Me.mskSurname, 5, 1)
		Me.tableLayoutFeatures.Controls.Add(Me.mskPassword, 2, 2)
		Me.tableLayoutFeatures.Controls.Add(Me.mskPortable, 5, 3)
		Me.tableLayoutFeatures.Controls.Add(Me.mskJob, 2, 3)
		Me.tableLayoutFeatures.Controls.Add(Me.mskMail, 2, 5)
		Me.tableLayoutFeatures.Controls.Add(Me.lblMail, 1, 5)
		Me.tableLayoutFeatures.Controls.Add(Me.lblTel, 1, 4)
		Me.tableLayoutFeatures.Controls.Add(Me.lblFax, 4, 4)
		Me.tableLayoutFeatures.Controls.Add(Me.lblJob, 1, 3)
		Me.tableLayoutFeatures.Controls.Add(Me.lblPassword, 1, 2)
		Me.tableLayoutFeatures.Controls.Add(Me.lblSurname, 4, 1)
		Me.tableLayoutFeatures.Controls.Add(Me.lblportable, 4, 3)
		Me.tableLayoutFeatures.Controls.Add(Me.lblCom, 1, 6)
		Me.tableLayoutFeatures.Controls.Add(Me.lbllabel, 1, 1)
		Me.tableLayoutFeatures.Controls.Add(Me.lblProfile, 1, 0)
		Me.tableLayoutFeatures.Controls.Add(Me.chkMultiProfile, 0, 0)
		Me.tableLayoutFeatures.Controls.Add(Me.chkMultiName, 0, 1)
		Me.tableLayoutFeatures.Controls.Add(Me.chkMultiPassword, 0, 2)
		Me.tableLayoutFeatures.Controls.Add(Me.chkMultiJob, 0, 3)
		Me.tableLayoutFeatures.Controls.Add(Me.chkMultiPhone, 0, 4)
		Me.tableLayoutFeatures.Controls.Add(Me.chkMultiMail, 0, 5)
		Me.tableLayoutFeatures.Controls.Add(Me.chkMultiSurname, 3, 1)
		Me.tableLayoutFeatures.Controls.Add(Me.chkMultiMobile, 3, 3)
		Me.tableLayoutFeatures.Controls.Add(Me.chkMultiFax, 3, 4)
		Me.tableLayoutFeatures.Controls.Add(Me.mskComment, 2, 6)
		Me.tableLayoutFeatures.Controls.Add(Me.gComboProfile, 2, 0)
		Me.tableLayoutFeatures.Location = New System.Drawing.Point(6, 22)
		Me.tableLayoutFeatures.Name = "tableLayoutFeatures"
		Me.tableLayoutFeatures.RowCount = 7
		Me.tableLayoutFeatures.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
		Me.tableLayoutFeatures.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
		Me.tableLayoutFeatures.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
		Me.tableLayoutFeatures.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33.0!))
		Me.tableLayoutFeatures.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
		Me.tableLayoutFeatures.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
		Me.tableLayoutFeatures.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 11.0!))
		Me.tableLayoutFeatures.Size = New System.Drawing.Size(977, 266)
		Me.tableLayoutFeatures.TabIndex = 0
		'
		'chkMultiComment
		'
		Me.chkMultiComment.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.chkMultiComment.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultiComment.ImageIndex = 0
		Me.chkMultiComment.Location = New System.Drawing.Point(3, 240)
		Me.chkMultiComment.Name = "chkMultiComment"
		Me.chkMultiComment.RedGreenMode = True
		Me.chkMultiComment.Size = New System.Drawing.Size(14, 16)
		Me.chkMultiComment.TabIndex = 27
		Me.chkMultiComment.Visible = False
		'
		'mskFax
		'
		Me.mskFax.BackColor = System.Drawing.SystemColors.Window
		Me.mskFax.BorderStyle = CType(1, Short)
		Me.mskFax.Dock = System.Windows.Forms.DockStyle.Fill
		Me.mskFax.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskFax.FontBold = False
		Me.mskFax.FontSize = 10
		Me.mskFax.GEnabled = True
		Me.mskFax.Location = New System.Drawing.Point(617, 163)
		Me.mskFax.Mask = Nothing
		Me.mskFax.MaxLength = 20
		Me.mskFax.Name = "mskFax"
		Me.mskFax.PasswordChar = Nothing
		Me.mskFax.PromptInclude = False
		Me.mskFax.Size = New System.Drawing.Size(357, 23)
		Me.mskFax.TabIndex = 23
		Me.mskFax.UpperLower = True
		'
		'mskTel
		'
		Me.mskTel.BackColor = System.Drawing.SystemColors.Window
		Me.mskTel.BorderStyle = CType(1, Short)
		Me.mskTel.Dock = System.Windows.Forms.DockStyle.Fill
		Me.mskTel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskTel.FontBold = False
		Me.mskTel.FontSize = 10
		Me.mskTel.GEnabled = True
		Me.mskTel.Location = New System.Drawing.Point(127, 163)
		Me.mskTel.Mask = Nothing
		Me.mskTel.MaxLength = 20
		Me.mskTel.Name = "mskTel"
		Me.mskTel.PasswordChar = Nothing
		Me.mskTel.PromptInclude = False
		Me.mskTel.Size = New System.Drawing.Size(357, 23)
		Me.mskTel.TabIndex = 20
		Me.mskTel.UpperLower = True
		'
		'mskLabel
		'
		Me.mskLabel.BackColor = System.Drawing.SystemColors.Window
		Me.mskLabel.BorderStyle = CType(1, Short)
		Me.mskLabel.Dock = System.Windows.Forms.DockStyle.Fill
		Me.mskLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskLabel.FontBold = False
		Me.mskLabel.FontSize = 10
		Me.mskLabel.GEnabled = True
		Me.mskLabel.Location = New System.Drawing.Point(127, 43)
		Me.mskLabel.Mask = Nothing
		Me.mskLabel.MaxLength = 32
		Me.mskLabel.Name = "mskLabel"
		Me.mskLabel.PasswordChar = Nothing
		Me.mskLabel.PromptInclude = False
		Me.mskLabel.Size = New System.Drawing.Size(357, 23)
		Me.mskLabel.TabIndex = 5
		Me.mskLabel.UpperLower = True
		'
		'mskSurname
		'
		Me.mskSurname.BackColor = System.Drawing.SystemColors.Window
		Me.mskSurname.BorderStyle = CType(1, Short)
		Me.mskSurname.Dock = System.Windows.Forms.DockStyle.Fill
		Me.mskSurname.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskSurname.FontBold = False
		Me.mskSurname.FontSize = 10
		Me.mskSurname.GEnabled = True
		Me.mskSurname.Location = New System.Drawing.Point(617, 43)
		Me.mskSurname.Mask = Nothing
		Me.mskSurname.MaxLength = 32
		Me.mskSurname.Name = "mskSurname"
		Me.mskSurname.PasswordChar = Nothing
		Me.mskSurname.PromptInclude = False
		Me.mskSurname.Size = New System.Drawing.Size(357, 23)
		Me.mskSurname.TabIndex = 8
		Me.mskSurname.UpperLower = True
		'
		'mskPassword
		'
		Me.mskPassword.BackColor = System.Drawing.SystemColors.Window
		Me.mskPassword.BorderStyle = CType(1, Short)
		Me.mskPassword.Dock = System.Windows.Forms.DockStyle.Fill
		Me.mskPassword.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskPassword.FontBold = False
		Me.mskPassword.FontSize = 10
		Me.mskPassword.GEnabled = True
		Me.mskPassword.Location = New System.Drawing.Point(127, 82)
		Me.mskPassword.Mask = Nothing
		Me.mskPassword.MaxLength = 10
		Me.mskPassword.Name = "mskPassword"
		Me.mskPassword.PasswordChar = "*"
		Me.mskPassword.PromptInclude = False
		Me.mskPassword.Size = New System.Drawing.Size(357, 23)
		Me.mskPassword.TabIndex = 11
		Me.mskPassword.UpperLower = True
		'
		'mskPortable
		'
		Me.mskPortable.BackColor = System.Drawing.SystemColors.Window
		Me.mskPortable.BorderStyle = CType(1, Short)
		Me.mskPortable.Dock = System.Windows.Forms.DockStyle.Fill
		Me.mskPortable.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskPortable.FontBold = False
		Me.mskPortable.FontSize = 10
		Me.mskPortable.GEnabled = True
		Me.mskPortable.Location = New System.Drawing.Point(617, 130)
		Me.mskPortable.Mask = Nothing
		Me.mskPortable.MaxLength = 20
		Me.mskPortable.Name = "mskPortable"
		Me.mskPortable.PasswordChar = Nothing
		Me.mskPortable.PromptInclude = False
		Me.mskPortable.Size = New System.Drawing.Size(357, 23)
		Me.mskPortable.TabIndex = 17
		Me.mskPortable.UpperLower = True
		'
		'mskJob
		'
		Me.mskJob.BackColor = System.Drawing.SystemColors.Window
		Me.mskJob.BorderStyle = CType(1, Short)
		Me.mskJob.Dock = System.Windows.Forms.DockStyle.Fill
		Me.mskJob.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskJob.FontBold = False
		Me.mskJob.FontSize = 10
		Me.mskJob.GEnabled = True
		Me.mskJob.Location = New System.Drawing.Point(127, 130)
		Me.mskJob.Mask = Nothing
		Me.mskJob.MaxLength = 32
		Me.mskJob.Name = "mskJob"
		Me.mskJob.PasswordChar = Nothing
		Me.mskJob.PromptInclude = False
		Me.mskJob.Size = New System.Drawing.Size(357, 23)
		Me.mskJob.TabIndex = 14
		Me.mskJob.UpperLower = True
		'
		'mskMail
		'
		Me.mskMail.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
		   Or System.Windows.Forms.AnchorStyles.Right))
		Me.mskMail.BackColor = System.Drawing.SystemColors.Window
		Me.mskMail.BorderStyle = CType(1, Short)
		Me.tableLayoutFeatures.SetColumnSpan(Me.mskMail, 4)
		Me.mskMail.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskMail.FontBold = False
		Me.mskMail.FontSize = 10
		Me.mskMail.GEnabled = True
		Me.mskMail.Location = New System.Drawing.Point(127, 199)
		Me.mskMail.Mask = Nothing
		Me.mskMail.MaxLength = 64
		Me.mskMail.Name = "mskMail"
		Me.mskMail.PasswordChar = Nothing
		Me.mskMail.PromptInclude = False
		Me.mskMail.Size = New System.Drawing.Size(847, 23)
		Me.mskMail.TabIndex = 26
		Me.mskMail.UpperLower = True
		'
		'lblMail
		'
		Me.lblMail.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.lblMail.AutoSize = True
		Me.lblMail.BackColor = System.Drawing.SystemColors.Control
		Me.lblMail.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMail.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMail.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMail.Location = New System.Drawing.Point(23, 205)
		Me.lblMail.Name = "lblMail"
		Me.lblMail.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMail.Size = New System.Drawing.Size(52, 16)
		Me.lblMail.TabIndex = 25
		Me.lblMail.Text = "E-Mail :"
		Me.lblMail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblTel
		'
		Me.lblTel.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.lblTel.AutoSize = True
		Me.lblTel.BackColor = System.Drawing.SystemColors.Control
		Me.lblTel.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTel.Location = New System.Drawing.Point(23, 170)
		Me.lblTel.Name = "lblTel"
		Me.lblTel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTel.Size = New System.Drawing.Size(68, 16)
		Me.lblTel.TabIndex = 19
		Me.lblTel.Text = "Téléphone"
		Me.lblTel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblFax
		'
		Me.lblFax.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.lblFax.AutoSize = True
		Me.lblFax.BackColor = System.Drawing.SystemColors.Control
		Me.lblFax.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFax.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFax.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFax.Location = New System.Drawing.Point(510, 170)
		Me.lblFax.Name = "lblFax"
		Me.lblFax.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFax.Size = New System.Drawing.Size(28, 16)
		Me.lblFax.TabIndex = 22
		Me.lblFax.Text = "Fax"
		Me.lblFax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblJob
		'
		Me.lblJob.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.lblJob.AutoSize = True
		Me.lblJob.BackColor = System.Drawing.SystemColors.Control
		Me.lblJob.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblJob.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblJob.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblJob.Location = New System.Drawing.Point(23, 135)
		Me.lblJob.Name = "lblJob"
		Me.lblJob.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblJob.Size = New System.Drawing.Size(65, 16)
		Me.lblJob.TabIndex = 13
		Me.lblJob.Text = "Fonction :"
		Me.lblJob.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblPassword
		'
		Me.lblPassword.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.lblPassword.AutoSize = True
		Me.lblPassword.BackColor = System.Drawing.SystemColors.Control
		Me.lblPassword.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPassword.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPassword.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPassword.Location = New System.Drawing.Point(23, 95)
		Me.lblPassword.Name = "lblPassword"
		Me.lblPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPassword.Size = New System.Drawing.Size(93, 16)
		Me.lblPassword.TabIndex = 10
		Me.lblPassword.Text = "&Mot de passe :"
		Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblSurname
		'
		Me.lblSurname.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.lblSurname.AutoSize = True
		Me.lblSurname.BackColor = System.Drawing.SystemColors.Control
		Me.lblSurname.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSurname.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSurname.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSurname.Location = New System.Drawing.Point(510, 51)
		Me.lblSurname.Name = "lblSurname"
		Me.lblSurname.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSurname.Size = New System.Drawing.Size(61, 16)
		Me.lblSurname.TabIndex = 7
		Me.lblSurname.Text = "Prénom :"
		Me.lblSurname.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblportable
		'
		Me.lblportable.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.lblportable.AutoSize = True
		Me.lblportable.BackColor = System.Drawing.SystemColors.Control
		Me.lblportable.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblportable.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblportable.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblportable.Location = New System.Drawing.Point(510, 135)
		Me.lblportable.Name = "lblportable"
		Me.lblportable.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblportable.Size = New System.Drawing.Size(64, 16)
		Me.lblportable.TabIndex = 16
		Me.lblportable.Text = "Portable :"
		Me.lblportable.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblCom
		'
		Me.lblCom.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.lblCom.AutoSize = True
		Me.lblCom.BackColor = System.Drawing.SystemColors.Control
		Me.lblCom.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCom.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCom.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCom.Location = New System.Drawing.Point(23, 240)
		Me.lblCom.Name = "lblCom"
		Me.lblCom.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCom.Size = New System.Drawing.Size(94, 16)
		Me.lblCom.TabIndex = 28
		Me.lblCom.Text = "&Commentaire :"
		Me.lblCom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lbllabel
		'
		Me.lbllabel.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.lbllabel.AutoSize = True
		Me.lbllabel.BackColor = System.Drawing.SystemColors.Control
		Me.lbllabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbllabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbllabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbllabel.Location = New System.Drawing.Point(23, 51)
		Me.lbllabel.Name = "lbllabel"
		Me.lbllabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbllabel.Size = New System.Drawing.Size(43, 16)
		Me.lbllabel.TabIndex = 4
		Me.lbllabel.Text = "Nom :"
		Me.lbllabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblProfile
		'
		Me.lblProfile.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.lblProfile.AutoSize = True
		Me.lblProfile.Location = New System.Drawing.Point(23, 12)
		Me.lblProfile.Name = "lblProfile"
		Me.lblProfile.Size = New System.Drawing.Size(46, 16)
		Me.lblProfile.TabIndex = 1
		Me.lblProfile.Text = "Profil :"
		'
		'chkMultiProfile
		'
		Me.chkMultiProfile.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.chkMultiProfile.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultiProfile.ImageIndex = 0
		Me.chkMultiProfile.Location = New System.Drawing.Point(3, 12)
		Me.chkMultiProfile.Name = "chkMultiProfile"
		Me.chkMultiProfile.RedGreenMode = True
		Me.chkMultiProfile.Size = New System.Drawing.Size(14, 16)
		Me.chkMultiProfile.TabIndex = 0
		Me.chkMultiProfile.Visible = False
		'
		'chkMultiName
		'
		Me.chkMultiName.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.chkMultiName.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultiName.ImageIndex = 0
		Me.chkMultiName.Location = New System.Drawing.Point(3, 51)
		Me.chkMultiName.Name = "chkMultiName"
		Me.chkMultiName.RedGreenMode = True
		Me.chkMultiName.Size = New System.Drawing.Size(14, 16)
		Me.chkMultiName.TabIndex = 3
		Me.chkMultiName.Visible = False
		'
		'chkMultiPassword
		'
		Me.chkMultiPassword.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.chkMultiPassword.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultiPassword.ImageIndex = 0
		Me.chkMultiPassword.Location = New System.Drawing.Point(3, 95)
		Me.chkMultiPassword.Name = "chkMultiPassword"
		Me.chkMultiPassword.RedGreenMode = True
		Me.chkMultiPassword.Size = New System.Drawing.Size(14, 16)
		Me.chkMultiPassword.TabIndex = 9
		Me.chkMultiPassword.Visible = False
		'
		'chkMultiJob
		'
		Me.chkMultiJob.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.chkMultiJob.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultiJob.ImageIndex = 0
		Me.chkMultiJob.Location = New System.Drawing.Point(3, 135)
		Me.chkMultiJob.Name = "chkMultiJob"
		Me.chkMultiJob.RedGreenMode = True
		Me.chkMultiJob.Size = New System.Drawing.Size(14, 16)
		Me.chkMultiJob.TabIndex = 12
		Me.chkMultiJob.Visible = False
		'
		'chkMultiPhone
		'
		Me.chkMultiPhone.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.chkMultiPhone.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultiPhone.ImageIndex = 0
		Me.chkMultiPhone.Location = New System.Drawing.Point(3, 170)
		Me.chkMultiPhone.Name = "chkMultiPhone"
		Me.chkMultiPhone.RedGreenMode = True
		Me.chkMultiPhone.Size = New System.Drawing.Size(14, 16)
		Me.chkMultiPhone.TabIndex = 18
		Me.chkMultiPhone.Visible = False
		'
		'chkMultiMail
		'
		Me.chkMultiMail.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.chkMultiMail.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultiMail.ImageIndex = 0
		Me.chkMultiMail.Location = New System.Drawing.Point(3, 205)
		Me.chkMultiMail.Name = "chkMultiMail"
		Me.chkMultiMail.RedGreenMode = True
		Me.chkMultiMail.Size = New System.Drawing.Size(14, 16)
		Me.chkMultiMail.TabIndex = 24
		Me.chkMultiMail.Visible = False
		'
		'chkMultiSurname
		'
		Me.chkMultiSurname.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.chkMultiSurname.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultiSurname.ImageIndex = 0
		Me.chkMultiSurname.Location = New System.Drawing.Point(490, 51)
		Me.chkMultiSurname.Name = "chkMultiSurname"
		Me.chkMultiSurname.RedGreenMode = True
		Me.chkMultiSurname.Size = New System.Drawing.Size(14, 16)
		Me.chkMultiSurname.TabIndex = 6
		Me.chkMultiSurname.Visible = False
		'
		'chkMultiMobile
		'
		Me.chkMultiMobile.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.chkMultiMobile.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultiMobile.ImageIndex = 0
		Me.chkMultiMobile.Location = New System.Drawing.Point(490, 135)
		Me.chkMultiMobile.Name = "chkMultiMobile"
		Me.chkMultiMobile.RedGreenMode = True
		Me.chkMultiMobile.Size = New System.Drawing.Size(14, 16)
		Me.chkMultiMobile.TabIndex = 15
		Me.chkMultiMobile.Visible = False
		'
		'chkMultiFax
		'
		Me.chkMultiFax.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.chkMultiFax.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultiFax.ImageIndex = 0
		Me.chkMultiFax.Location = New System.Drawing.Point(490, 170)
		Me.chkMultiFax.Name = "chkMultiFax"
		Me.chkMultiFax.RedGreenMode = True
		Me.chkMultiFax.Size = New System.Drawing.Size(14, 16)
		Me.chkMultiFax.TabIndex = 21
		Me.chkMultiFax.Visible = False
		'
		'mskComment
		'
		Me.mskComment.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
		   Or System.Windows.Forms.AnchorStyles.Right))
		Me.mskComment.BackColor = System.Drawing.SystemColors.Window
		Me.mskComment.BorderStyle = CType(1, Short)
		Me.tableLayoutFeatures.SetColumnSpan(Me.mskComment, 4)
		Me.mskComment.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskComment.FontBold = False
		Me.mskComment.FontSize = 10
		Me.mskComment.GEnabled = True
		Me.mskComment.Location = New System.Drawing.Point(127, 234)
		Me.mskComment.Mask = Nothing
		Me.mskComment.MaxLength = 64
		Me.mskComment.Name = "mskComment"
		Me.mskComment.PasswordChar = Nothing
		Me.mskComment.PromptInclude = False
		Me.mskComment.Size = New System.Drawing.Size(847, 23)
		Me.mskComment.TabIndex = 29
		Me.mskComment.UpperLower = True
		'
		'gComboProfile
		'
		Me.gComboProfile.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
		   Or System.Windows.Forms.AnchorStyles.Right))
		Me.gComboProfile.BackColor = System.Drawing.Color.FromARGB(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.gComboProfile.BoundColumn = Nothing
		Me.gComboProfile.BoundText = ""
		Me.tableLayoutFeatures.SetColumnSpan(Me.gComboProfile, 4)
		Me.gComboProfile.DSN = Nothing
		Me.gComboProfile.FontSize = 10
		Me.gComboProfile.ForeColor = System.Drawing.Color.FromARGB(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.gComboProfile.GEnabled = True
		Me.gComboProfile.ListField = Nothing
		Me.gComboProfile.Location = New System.Drawing.Point(127, 3)
		Me.gComboProfile.Mask = Nothing
		Me.gComboProfile.MaxLength = 0
		Me.gComboProfile.Name = "gComboProfile"
		Me.gComboProfile.SelectedIndex = -1
		Me.gComboProfile.Size = New System.Drawing.Size(847, 24)
		Me.gComboProfile.SQL = Nothing
		Me.gComboProfile.TabIndex = 2
		Me.gComboProfile.Tabul = True
		Me.gComboProfile.TextProportion = 0.12
		Me.gComboProfile.UpperLower = False
		Me.gComboProfile.VisibleText = True
		'
		'groupBoxStartCash
		'
		Me.groupBoxStartCash.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
				  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.groupBoxStartCash.Controls.Add(Me.chkMultiStartCash)
		Me.groupBoxStartCash.Controls.Add(Me.chkMultiAmountMonitoring)
		Me.groupBoxStartCash.Controls.Add(Me.mskStartCash)
		Me.groupBoxStartCash.Controls.Add(Me.chkAmountMonitoring)
		Me.groupBoxStartCash.Controls.Add(Me.LblStartCash)
		Me.groupBoxStartCash.Location = New System.Drawing.Point(5, 486)
		Me.groupBoxStartCash.Name = "groupBoxStartCash"
		Me.groupBoxStartCash.Size = New System.Drawing.Size(992, 65)
		Me.groupBoxStartCash.TabIndex = 3
		Me.groupBoxStartCash.TabStop = False
		Me.groupBoxStartCash.Text = "Start cash"
		'
		'chkMultiStartCash
		'
		Me.chkMultiStartCash.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.chkMultiStartCash.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultiStartCash.ImageIndex = 0
		Me.chkMultiStartCash.Location = New System.Drawing.Point(9, 41)
		Me.chkMultiStartCash.Name = "chkMultiStartCash"
		Me.chkMultiStartCash.RedGreenMode = True
		Me.chkMultiStartCash.Size = New System.Drawing.Size(14, 16)
		Me.chkMultiStartCash.TabIndex = 4
		Me.chkMultiStartCash.Visible = False
		'
		'chkMultiAmountMonitoring
		'
		Me.chkMultiAmountMonitoring.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.chkMultiAmountMonitoring.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultiAmountMonitoring.ImageIndex = 0
		Me.chkMultiAmountMonitoring.Location = New System.Drawing.Point(9, 19)
		Me.chkMultiAmountMonitoring.Name = "chkMultiAmountMonitoring"
		Me.chkMultiAmountMonitoring.RedGreenMode = True
		Me.chkMultiAmountMonitoring.Size = New System.Drawing.Size(14, 16)
		Me.chkMultiAmountMonitoring.TabIndex = 3
		Me.chkMultiAmountMonitoring.Visible = False
		'
		'mskStartCash
		'
		Me.mskStartCash.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
				  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskStartCash.BackColor = System.Drawing.SystemColors.Window
		Me.mskStartCash.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskStartCash.FontSize = 10
		Me.mskStartCash.GAllowEmpty = False
		Me.mskStartCash.GEnabled = True
		Me.mskStartCash.Location = New System.Drawing.Point(113, 40)
		Me.mskStartCash.Name = "mskStartCash"
		Me.mskStartCash.Negative = False
		Me.mskStartCash.Size = New System.Drawing.Size(873, 23)
		Me.mskStartCash.TabIndex = 2
		Me.mskStartCash.ViewFormat = ""
		'
		'chkAmountMonitoring
		'
		Me.chkAmountMonitoring.BackColor = System.Drawing.SystemColors.Control
		Me.chkAmountMonitoring.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkAmountMonitoring.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAmountMonitoring.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAmountMonitoring.Location = New System.Drawing.Point(113, 16)
		Me.chkAmountMonitoring.Name = "chkAmountMonitoring"
		Me.chkAmountMonitoring.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkAmountMonitoring.Size = New System.Drawing.Size(173, 25)
		Me.chkAmountMonitoring.TabIndex = 1
		Me.chkAmountMonitoring.Text = "Saisie lors de l'arrèté"
		Me.chkAmountMonitoring.UseVisualStyleBackColor = False
		'
		'LblStartCash
		'
		Me.LblStartCash.AutoSize = True
		Me.LblStartCash.BackColor = System.Drawing.SystemColors.Control
		Me.LblStartCash.Cursor = System.Windows.Forms.Cursors.Default
		Me.LblStartCash.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblStartCash.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LblStartCash.Location = New System.Drawing.Point(29, 19)
		Me.LblStartCash.Name = "LblStartCash"
		Me.LblStartCash.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LblStartCash.Size = New System.Drawing.Size(63, 16)
		Me.LblStartCash.TabIndex = 0
		Me.LblStartCash.Text = "Montant :"
		'
		'groupBoxValid
		'
		Me.groupBoxValid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
				  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.groupBoxValid.BackColor = System.Drawing.SystemColors.Control
		Me.groupBoxValid.Controls.Add(Me.chkMultiCalendar)
		Me.groupBoxValid.Controls.Add(Me.chkMultiValid)
		Me.groupBoxValid.Controls.Add(Me.chkValid)
		Me.groupBoxValid.Controls.Add(Me.gComboAct)
		Me.groupBoxValid.Controls.Add(Me.lblCalact)
		Me.groupBoxValid.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.groupBoxValid.Location = New System.Drawing.Point(5, 387)
		Me.groupBoxValid.Name = "groupBoxValid"
		Me.groupBoxValid.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.groupBoxValid.Size = New System.Drawing.Size(992, 79)
		Me.groupBoxValid.TabIndex = 2
		Me.groupBoxValid.TabStop = False
		Me.groupBoxValid.Text = "Autorisation de vente"
		Me.groupBoxValid.UseCompatibleTextRendering = True
		'
		'chkMultiCalendar
		'
		Me.chkMultiCalendar.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.chkMultiCalendar.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultiCalendar.ImageIndex = 0
		Me.chkMultiCalendar.Location = New System.Drawing.Point(9, 51)
		Me.chkMultiCalendar.Name = "chkMultiCalendar"
		Me.chkMultiCalendar.RedGreenMode = True
		Me.chkMultiCalendar.Size = New System.Drawing.Size(14, 16)
		Me.chkMultiCalendar.TabIndex = 2
		Me.chkMultiCalendar.Visible = False
		'
		'chkMultiValid
		'
		Me.chkMultiValid.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.chkMultiValid.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultiValid.ImageIndex = 0
		Me.chkMultiValid.Location = New System.Drawing.Point(9, 23)
		Me.chkMultiValid.Name = "chkMultiValid"
		Me.chkMultiValid.RedGreenMode = True
		Me.chkMultiValid.Size = New System.Drawing.Size(14, 16)
		Me.chkMultiValid.TabIndex = 0
		Me.chkMultiValid.Visible = False
		'
		'chkValid
		'
		Me.chkValid.AutoSize = True
		Me.chkValid.BackColor = System.Drawing.SystemColors.Control
		Me.chkValid.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkValid.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkValid.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkValid.Location = New System.Drawing.Point(133, 22)
		Me.chkValid.Name = "chkValid"
		Me.chkValid.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkValid.Size = New System.Drawing.Size(62, 20)
		Me.chkValid.TabIndex = 1
		Me.chkValid.Text = "&Valide"
		Me.chkValid.UseVisualStyleBackColor = False
		'
		'gComboAct
		'
		Me.gComboAct.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
		   Or System.Windows.Forms.AnchorStyles.Right))
		Me.gComboAct.BackColor = System.Drawing.Color.FromARGB(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.gComboAct.BoundColumn = Nothing
		Me.gComboAct.BoundText = ""
		Me.gComboAct.DSN = Nothing
		Me.gComboAct.FontSize = 10
		Me.gComboAct.ForeColor = System.Drawing.Color.FromARGB(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.gComboAct.GEnabled = True
		Me.gComboAct.ListField = Nothing
		Me.gComboAct.Location = New System.Drawing.Point(133, 48)
		Me.gComboAct.Mask = Nothing
		Me.gComboAct.MaxLength = 0
		Me.gComboAct.Name = "gComboAct"
		Me.gComboAct.SelectedIndex = -1
		Me.gComboAct.Size = New System.Drawing.Size(847, 24)
		Me.gComboAct.SQL = Nothing
		Me.gComboAct.TabIndex = 4
		Me.gComboAct.Tabul = True
		Me.gComboAct.TextProportion = 0.12
		Me.gComboAct.UpperLower = False
		Me.gComboAct.VisibleText = True
		'
		'lblCalact
		'
		Me.lblCalact.AutoSize = True
		Me.lblCalact.BackColor = System.Drawing.SystemColors.Control
		Me.lblCalact.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCalact.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCalact.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCalact.Location = New System.Drawing.Point(29, 51)
		Me.lblCalact.Name = "lblCalact"
		Me.lblCalact.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCalact.Size = New System.Drawing.Size(72, 16)
		Me.lblCalact.TabIndex = 3
		Me.lblCalact.Text = "C&alendrier:"
		'
		'groupBoxFeatures
		'
		Me.groupBoxFeatures.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
				  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.groupBoxFeatures.Controls.Add(Me.tableLayoutFeatures)
		Me.groupBoxFeatures.Location = New System.Drawing.Point(5, 72)
		Me.groupBoxFeatures.Name = "groupBoxFeatures"
		Me.groupBoxFeatures.Size = New System.Drawing.Size(992, 288)
		Me.groupBoxFeatures.TabIndex = 1
		Me.groupBoxFeatures.TabStop = False
		Me.groupBoxFeatures.Text = "Caractéristiques"
		'
		'mdiUser
		'
		Me.AcceptButton = Me.cmdOk
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(1001, 736)
		Me.Controls.Add(Me.groupBoxStartCash)
		Me.Controls.Add(Me.groupBoxFeatures)
		Me.Controls.Add(Me.cmdOk)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdHelp)
		Me.Controls.Add(Me.fraId)
		Me.Controls.Add(Me.groupBoxValid)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 32)
		Me.Name = "mdiUser"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "mdiUser"
		Me.fraId.ResumeLayout(False)
		Me.fraId.PerformLayout()
		CType(Me.picCashier, System.ComponentModel.ISupportInitialize).EndInit()
		Me.tableLayoutFeatures.ResumeLayout(False)
		Me.tableLayoutFeatures.PerformLayout()
		CType(Me.mskFax, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskTel, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskSurname, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskPassword, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskPortable, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskJob, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskMail, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskComment, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.gComboProfile, System.ComponentModel.ISupportInitialize).EndInit()
		Me.groupBoxStartCash.ResumeLayout(False)
		Me.groupBoxStartCash.PerformLayout()
		CType(Me.mskStartCash, System.ComponentModel.ISupportInitialize).EndInit()
		Me.groupBoxValid.ResumeLayout(False)
		Me.groupBoxValid.PerformLayout()
		CType(Me.gComboAct, System.ComponentModel.ISupportInitialize).EndInit()
		Me.groupBoxFeatures.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents picCashier As System.Windows.Forms.PictureBox
	Public WithEvents lblCode As System.Windows.Forms.Label
	Public WithEvents lblCodeValue As System.Windows.Forms.Label
	Public WithEvents fraId As System.Windows.Forms.GroupBox
	Public WithEvents lblPassword As System.Windows.Forms.Label
	Public WithEvents lblCom As System.Windows.Forms.Label
	Public WithEvents lblportable As System.Windows.Forms.Label
	Public WithEvents lblTel As System.Windows.Forms.Label
	Public WithEvents lblFax As System.Windows.Forms.Label
	Public WithEvents lblMail As System.Windows.Forms.Label
	Public WithEvents lblJob As System.Windows.Forms.Label
	Public WithEvents lblSurname As System.Windows.Forms.Label
	Public WithEvents lbllabel As System.Windows.Forms.Label
	Public WithEvents mskPassword As GXMask.GMask
	Public WithEvents mskTel As GXMask.GMask
	Public WithEvents mskJob As GXMask.GMask
	Public WithEvents mskLabel As GXMask.GMask
	Public WithEvents mskMail As GXMask.GMask
	Public WithEvents mskPortable As GXMask.GMask
	Public WithEvents mskFax As GXMask.GMask
	Public WithEvents mskSurname As GXMask.GMask
	Public WithEvents chkValid As System.Windows.Forms.CheckBox
	Public WithEvents gComboAct As GXCombo.GCombo
	Public WithEvents lblCalact As System.Windows.Forms.Label
	Public WithEvents groupBoxValid As System.Windows.Forms.GroupBox
	Public WithEvents chkAmountMonitoring As System.Windows.Forms.CheckBox
	Public WithEvents mskStartCash As GXNumeric.GNumeric
	Public WithEvents LblStartCash As System.Windows.Forms.Label
	Friend WithEvents tableLayoutFeatures As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents groupBoxStartCash As System.Windows.Forms.GroupBox
	Friend WithEvents groupBoxFeatures As System.Windows.Forms.GroupBox
	Public WithEvents gComboProfile As GXCombo.GCombo
	Friend WithEvents lblProfile As System.Windows.Forms.Label
    Public WithEvents lstCodes As System.Windows.Forms.ListBox
    Public WithEvents chkMultiComment As GXCheckBox.GCheckBox
    Public WithEvents chkMultiProfile As GXCheckBox.GCheckBox
    Public WithEvents chkMultiName As GXCheckBox.GCheckBox
    Public WithEvents chkMultiPassword As GXCheckBox.GCheckBox
    Public WithEvents chkMultiJob As GXCheckBox.GCheckBox
    Public WithEvents chkMultiPhone As GXCheckBox.GCheckBox
    Public WithEvents chkMultiMail As GXCheckBox.GCheckBox
    Public WithEvents chkMultiSurname As GXCheckBox.GCheckBox
    Public WithEvents chkMultiMobile As GXCheckBox.GCheckBox
    Public WithEvents chkMultiFax As GXCheckBox.GCheckBox
    Public WithEvents chkMultiCalendar As GXCheckBox.GCheckBox
    Public WithEvents chkMultiValid As GXCheckBox.GCheckBox
    Public WithEvents chkMultiStartCash As GXCheckBox.GCheckBox
    Public WithEvents chkMultiAmountMonitoring As GXCheckBox.GCheckBox
    Public WithEvents mskComment As GXMask.GMask
#End Region 
End Class

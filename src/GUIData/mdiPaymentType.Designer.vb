Partial Class mdiPaymentType
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiPaymentType))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.fraId = New System.Windows.Forms.GroupBox
        Me.lblCompanyCode = New System.Windows.Forms.Label
        Me.lblCompany = New System.Windows.Forms.Label
        Me.picPaymentType = New System.Windows.Forms.PictureBox
        Me.mskCode = New GXMask.GMask
        Me.lblCodeValue = New System.Windows.Forms.Label
        Me.lblCode = New System.Windows.Forms.Label
        Me.SSTab1 = New System.Windows.Forms.TabControl
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage
        Me.chkUseCashDrawer = New System.Windows.Forms.CheckBox
        Me.lblTape = New System.Windows.Forms.Label
        Me.lblOrder = New System.Windows.Forms.Label
        Me.lblLabel = New System.Windows.Forms.Label
        Me.mskLabel = New GXMask.GMask
        Me.mskOrder = New GXMask.GMask
        Me.mskTape = New GXMask.GMask
        Me.chkSale = New System.Windows.Forms.CheckBox
        Me.chkCash = New System.Windows.Forms.CheckBox
        Me.fraCurrency = New System.Windows.Forms.GroupBox
        Me.GCmbCurrency = New GXComboBox.GComboBox
        Me.chkMainCurrency = New System.Windows.Forms.CheckBox
        Me.chkEditCur = New System.Windows.Forms.CheckBox
        Me.lblCurrency = New System.Windows.Forms.Label
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ListMoreInfo = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.Picture1 = New System.Windows.Forms.PictureBox
        Me.lblMorenfoLink = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lstMoreInfo = New System.Windows.Forms.ListBox
        Me.lblMoreInfos = New System.Windows.Forms.Label
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.cmdAddMoreInfo = New System.Windows.Forms.Button
        Me.cmdDeleteMoreInfo = New System.Windows.Forms.Button
        Me.fraId.SuspendLayout()
        CType(Me.picPaymentType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskOrder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskTape, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraCurrency.SuspendLayout()
        CType(Me.GCmbCurrency, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.ListMoreInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(524, 540)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 2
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
        Me.cmdCancel.Location = New System.Drawing.Point(610, 540)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(697, 540)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 4
        Me.cmdHelp.Text = "A&ide"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'fraId
        '
        Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraId.BackColor = System.Drawing.SystemColors.Control
        Me.fraId.Controls.Add(Me.lblCompanyCode)
        Me.fraId.Controls.Add(Me.lblCompany)
        Me.fraId.Controls.Add(Me.picPaymentType)
        Me.fraId.Controls.Add(Me.mskCode)
        Me.fraId.Controls.Add(Me.lblCodeValue)
        Me.fraId.Controls.Add(Me.lblCode)
        Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraId.Location = New System.Drawing.Point(9, 5)
        Me.fraId.Name = "fraId"
        Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraId.Size = New System.Drawing.Size(768, 65)
        Me.fraId.TabIndex = 0
        Me.fraId.TabStop = False
        Me.fraId.Text = "Identification"
        Me.fraId.UseCompatibleTextRendering = True
        '
        'lblCompanyCode
        '
        Me.lblCompanyCode.AutoSize = True
        Me.lblCompanyCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCompanyCode.Location = New System.Drawing.Point(426, 29)
        Me.lblCompanyCode.Name = "lblCompanyCode"
        Me.lblCompanyCode.Size = New System.Drawing.Size(32, 16)
        Me.lblCompanyCode.TabIndex = 21
        Me.lblCompanyCode.Text = "123"
        '
        'lblCompany
        '
        Me.lblCompany.AutoSize = True
        Me.lblCompany.Location = New System.Drawing.Point(321, 29)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.Size = New System.Drawing.Size(99, 16)
        Me.lblCompany.TabIndex = 20
        Me.lblCompany.Text = "CompanyCode :"
        '
        'picPaymentType
        '
        Me.picPaymentType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picPaymentType.BackColor = System.Drawing.SystemColors.Control
        Me.picPaymentType.Cursor = System.Windows.Forms.Cursors.Default
        Me.picPaymentType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picPaymentType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picPaymentType.Image = CType(resources.GetObject("picPaymentType.Image"), System.Drawing.Image)
        Me.picPaymentType.Location = New System.Drawing.Point(728, 21)
        Me.picPaymentType.Name = "picPaymentType"
        Me.picPaymentType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picPaymentType.Size = New System.Drawing.Size(32, 32)
        Me.picPaymentType.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picPaymentType.TabIndex = 19
        Me.picPaymentType.TabStop = False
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
        Me.mskCode.Location = New System.Drawing.Point(94, 26)
        Me.mskCode.Mask = "AAAAA"
        Me.mskCode.MaxLength = CType(0, Short)
        Me.mskCode.Name = "mskCode"
        Me.mskCode.PasswordChar = Nothing
        Me.mskCode.PromptInclude = False
        Me.mskCode.Size = New System.Drawing.Size(87, 23)
        Me.mskCode.TabIndex = 1
        Me.mskCode.UpperLower = False
        '
        'lblCodeValue
        '
        Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCodeValue.Location = New System.Drawing.Point(91, 27)
        Me.lblCodeValue.Name = "lblCodeValue"
        Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodeValue.Size = New System.Drawing.Size(77, 21)
        Me.lblCodeValue.TabIndex = 6
        Me.lblCodeValue.Text = "WWWWW"
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCode.Location = New System.Drawing.Point(35, 29)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCode.Size = New System.Drawing.Size(46, 16)
        Me.lblCode.TabIndex = 0
        Me.lblCode.Text = "&Code :"
        '
        'SSTab1
        '
        Me.SSTab1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(8, 80)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(768, 454)
        Me.SSTab1.TabIndex = 1
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.chkUseCashDrawer)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblTape)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblOrder)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.mskLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.mskOrder)
        Me._SSTab1_TabPage0.Controls.Add(Me.mskTape)
        Me._SSTab1_TabPage0.Controls.Add(Me.chkSale)
        Me._SSTab1_TabPage0.Controls.Add(Me.chkCash)
        Me._SSTab1_TabPage0.Controls.Add(Me.fraCurrency)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(760, 428)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "Tab 0"
        '
        'chkUseCashDrawer
        '
        Me.chkUseCashDrawer.BackColor = System.Drawing.SystemColors.Control
        Me.chkUseCashDrawer.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUseCashDrawer.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseCashDrawer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUseCashDrawer.Location = New System.Drawing.Point(35, 118)
        Me.chkUseCashDrawer.Name = "chkUseCashDrawer"
        Me.chkUseCashDrawer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUseCashDrawer.Size = New System.Drawing.Size(382, 33)
        Me.chkUseCashDrawer.TabIndex = 10
        Me.chkUseCashDrawer.Text = "Use Cash Drawer"
        Me.chkUseCashDrawer.UseVisualStyleBackColor = False
        '
        'lblTape
        '
        Me.lblTape.AutoSize = True
        Me.lblTape.BackColor = System.Drawing.SystemColors.Control
        Me.lblTape.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTape.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTape.Location = New System.Drawing.Point(35, 169)
        Me.lblTape.Name = "lblTape"
        Me.lblTape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTape.Size = New System.Drawing.Size(112, 16)
        Me.lblTape.TabIndex = 17
        Me.lblTape.Text = "Touche associée :"
        '
        'lblOrder
        '
        Me.lblOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOrder.AutoSize = True
        Me.lblOrder.BackColor = System.Drawing.SystemColors.Control
        Me.lblOrder.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOrder.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOrder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOrder.Location = New System.Drawing.Point(543, 169)
        Me.lblOrder.Name = "lblOrder"
        Me.lblOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOrder.Size = New System.Drawing.Size(76, 16)
        Me.lblOrder.TabIndex = 18
        Me.lblOrder.Text = "N° d'ordre :"
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel.Location = New System.Drawing.Point(35, 21)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel.Size = New System.Drawing.Size(53, 16)
        Me.lblLabel.TabIndex = 28
        Me.lblLabel.Text = "&Libellé :"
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
        Me.mskLabel.Location = New System.Drawing.Point(91, 16)
        Me.mskLabel.Mask = Nothing
        Me.mskLabel.MaxLength = CType(64, Short)
        Me.mskLabel.Name = "mskLabel"
        Me.mskLabel.PasswordChar = Nothing
        Me.mskLabel.PromptInclude = False
        Me.mskLabel.Size = New System.Drawing.Size(654, 23)
        Me.mskLabel.TabIndex = 27
        Me.mskLabel.UpperLower = True
        '
        'mskOrder
        '
        Me.mskOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskOrder.BackColor = System.Drawing.SystemColors.Window
        Me.mskOrder.BorderStyle = CType(1, Short)
        Me.mskOrder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskOrder.FontBold = False
        Me.mskOrder.FontSize = CType(10, Short)
        Me.mskOrder.GEnabled = True
        Me.mskOrder.Location = New System.Drawing.Point(640, 166)
        Me.mskOrder.Mask = "99"
        Me.mskOrder.MaxLength = CType(0, Short)
        Me.mskOrder.Name = "mskOrder"
        Me.mskOrder.PasswordChar = Nothing
        Me.mskOrder.PromptInclude = False
        Me.mskOrder.Size = New System.Drawing.Size(105, 23)
        Me.mskOrder.TabIndex = 16
        Me.mskOrder.UpperLower = True
        '
        'mskTape
        '
        Me.mskTape.BackColor = System.Drawing.SystemColors.Window
        Me.mskTape.BorderStyle = CType(1, Short)
        Me.mskTape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskTape.FontBold = False
        Me.mskTape.FontSize = CType(10, Short)
        Me.mskTape.GEnabled = True
        Me.mskTape.Location = New System.Drawing.Point(175, 166)
        Me.mskTape.Mask = Nothing
        Me.mskTape.MaxLength = CType(1, Short)
        Me.mskTape.Name = "mskTape"
        Me.mskTape.PasswordChar = Nothing
        Me.mskTape.PromptInclude = False
        Me.mskTape.Size = New System.Drawing.Size(49, 23)
        Me.mskTape.TabIndex = 15
        Me.mskTape.UpperLower = True
        '
        'chkSale
        '
        Me.chkSale.BackColor = System.Drawing.SystemColors.Control
        Me.chkSale.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSale.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSale.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSale.Location = New System.Drawing.Point(35, 50)
        Me.chkSale.Name = "chkSale"
        Me.chkSale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSale.Size = New System.Drawing.Size(150, 23)
        Me.chkSale.TabIndex = 8
        Me.chkSale.Text = "Accepté en vente"
        Me.chkSale.UseVisualStyleBackColor = False
        '
        'chkCash
        '
        Me.chkCash.BackColor = System.Drawing.SystemColors.Control
        Me.chkCash.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCash.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCash.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCash.Location = New System.Drawing.Point(35, 79)
        Me.chkCash.Name = "chkCash"
        Me.chkCash.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCash.Size = New System.Drawing.Size(97, 33)
        Me.chkCash.TabIndex = 9
        Me.chkCash.Text = "Espèce"
        Me.chkCash.UseVisualStyleBackColor = False
        '
        'fraCurrency
        '
        Me.fraCurrency.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraCurrency.BackColor = System.Drawing.SystemColors.Control
        Me.fraCurrency.Controls.Add(Me.GCmbCurrency)
        Me.fraCurrency.Controls.Add(Me.chkMainCurrency)
        Me.fraCurrency.Controls.Add(Me.chkEditCur)
        Me.fraCurrency.Controls.Add(Me.lblCurrency)
        Me.fraCurrency.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCurrency.Location = New System.Drawing.Point(35, 226)
        Me.fraCurrency.Name = "fraCurrency"
        Me.fraCurrency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCurrency.Size = New System.Drawing.Size(710, 169)
        Me.fraCurrency.TabIndex = 10
        Me.fraCurrency.TabStop = False
        Me.fraCurrency.Text = "Frame1"
        Me.fraCurrency.UseCompatibleTextRendering = True
        '
        'GCmbCurrency
        '
        Me.GCmbCurrency.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GCmbCurrency.BackColor = System.Drawing.SystemColors.Window
        Me.GCmbCurrency.FontSize = CType(10, Short)
        Me.GCmbCurrency.GEnabled = True
        Me.GCmbCurrency.Location = New System.Drawing.Point(140, 60)
        Me.GCmbCurrency.Mask = Nothing
        Me.GCmbCurrency.MaxLength = CType(5, Short)
        Me.GCmbCurrency.Name = "GCmbCurrency"
        Me.GCmbCurrency.SelectedIndex = -1
        Me.GCmbCurrency.SelectedItem = Nothing
        Me.GCmbCurrency.Size = New System.Drawing.Size(564, 28)
        Me.GCmbCurrency.TabIndex = 15
        Me.GCmbCurrency.Tabul = True
        Me.GCmbCurrency.TextProportion = 0.16
        Me.GCmbCurrency.UpperLower = False
        Me.GCmbCurrency.VisibleText = True
        '
        'chkMainCurrency
        '
        Me.chkMainCurrency.BackColor = System.Drawing.SystemColors.Control
        Me.chkMainCurrency.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMainCurrency.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMainCurrency.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMainCurrency.Location = New System.Drawing.Point(17, 17)
        Me.chkMainCurrency.Name = "chkMainCurrency"
        Me.chkMainCurrency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMainCurrency.Size = New System.Drawing.Size(232, 33)
        Me.chkMainCurrency.TabIndex = 12
        Me.chkMainCurrency.Text = "Associé à la devise principale"
        Me.chkMainCurrency.UseVisualStyleBackColor = False
        '
        'chkEditCur
        '
        Me.chkEditCur.BackColor = System.Drawing.SystemColors.Control
        Me.chkEditCur.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkEditCur.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEditCur.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkEditCur.Location = New System.Drawing.Point(17, 99)
        Me.chkEditCur.Name = "chkEditCur"
        Me.chkEditCur.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkEditCur.Size = New System.Drawing.Size(310, 33)
        Me.chkEditCur.TabIndex = 11
        Me.chkEditCur.Text = "Saisie de la devise au réglement"
        Me.chkEditCur.UseVisualStyleBackColor = False
        '
        'lblCurrency
        '
        Me.lblCurrency.AutoSize = True
        Me.lblCurrency.BackColor = System.Drawing.SystemColors.Control
        Me.lblCurrency.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCurrency.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrency.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCurrency.Location = New System.Drawing.Point(17, 62)
        Me.lblCurrency.Name = "lblCurrency"
        Me.lblCurrency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCurrency.Size = New System.Drawing.Size(117, 16)
        Me.lblCurrency.TabIndex = 14
        Me.lblCurrency.Text = "&Devise par défaut :"
        '
        '_SSTab1_TabPage1
        '
        Me._SSTab1_TabPage1.Controls.Add(Me.TableLayoutPanel1)
        Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        Me._SSTab1_TabPage1.Size = New System.Drawing.Size(760, 428)
        Me._SSTab1_TabPage1.TabIndex = 1
        Me._SSTab1_TabPage1.Text = "Tab 1"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 78.13051!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 21.86949!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(4, 9)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 45.03817!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 54.96183!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(752, 413)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'Panel1
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.Panel1, 2)
        Me.Panel1.Controls.Add(Me.ListMoreInfo)
        Me.Panel1.Controls.Add(Me.Picture1)
        Me.Panel1.Controls.Add(Me.lblMorenfoLink)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 189)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(746, 221)
        Me.Panel1.TabIndex = 0
        '
        'ListMoreInfo
        '
        Me.ListMoreInfo.AllowColMove = False
        Me.ListMoreInfo.AllowColSelect = False
        Me.ListMoreInfo.AllowSort = False
        Me.ListMoreInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListMoreInfo.CaptionHeight = 17
        Me.ListMoreInfo.ExtendRightColumn = True
        Me.ListMoreInfo.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListMoreInfo.GroupByCaption = "Drag a column header here to group by that column"
        Me.ListMoreInfo.Images.Add(CType(resources.GetObject("ListMoreInfo.Images"), System.Drawing.Image))
        Me.ListMoreInfo.Location = New System.Drawing.Point(6, 29)
        Me.ListMoreInfo.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
        Me.ListMoreInfo.Name = "ListMoreInfo"
        Me.ListMoreInfo.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.ListMoreInfo.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.ListMoreInfo.PreviewInfo.ZoomFactor = 75
        Me.ListMoreInfo.PrintInfo.PageSettings = CType(resources.GetObject("ListMoreInfo.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.ListMoreInfo.RowHeight = 15
        Me.ListMoreInfo.Size = New System.Drawing.Size(737, 190)
        Me.ListMoreInfo.TabIndex = 27
        Me.ListMoreInfo.Text = "C1TrueDBGrid1"
        Me.ListMoreInfo.PropBag = resources.GetString("ListMoreInfo.PropBag")
        '
        'Picture1
        '
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
        Me.Picture1.Location = New System.Drawing.Point(7, 6)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(16, 16)
        Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Picture1.TabIndex = 26
        Me.Picture1.TabStop = False
        '
        'lblMorenfoLink
        '
        Me.lblMorenfoLink.BackColor = System.Drawing.SystemColors.Control
        Me.lblMorenfoLink.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMorenfoLink.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMorenfoLink.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMorenfoLink.Location = New System.Drawing.Point(30, 6)
        Me.lblMorenfoLink.Name = "lblMorenfoLink"
        Me.lblMorenfoLink.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMorenfoLink.Size = New System.Drawing.Size(509, 17)
        Me.lblMorenfoLink.TabIndex = 24
        Me.lblMorenfoLink.Text = "lblMorenfoLink"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lstMoreInfo)
        Me.Panel2.Controls.Add(Me.lblMoreInfos)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(581, 180)
        Me.Panel2.TabIndex = 1
        '
        'lstMoreInfo
        '
        Me.lstMoreInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstMoreInfo.BackColor = System.Drawing.SystemColors.Window
        Me.lstMoreInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstMoreInfo.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstMoreInfo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstMoreInfo.ItemHeight = 16
        Me.lstMoreInfo.Location = New System.Drawing.Point(3, 25)
        Me.lstMoreInfo.Name = "lstMoreInfo"
        Me.lstMoreInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstMoreInfo.Size = New System.Drawing.Size(571, 132)
        Me.lstMoreInfo.Sorted = True
        Me.lstMoreInfo.TabIndex = 22
        '
        'lblMoreInfos
        '
        Me.lblMoreInfos.BackColor = System.Drawing.SystemColors.Control
        Me.lblMoreInfos.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMoreInfos.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMoreInfos.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMoreInfos.Location = New System.Drawing.Point(5, 4)
        Me.lblMoreInfos.Name = "lblMoreInfos"
        Me.lblMoreInfos.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMoreInfos.Size = New System.Drawing.Size(376, 17)
        Me.lblMoreInfos.TabIndex = 23
        Me.lblMoreInfos.Text = "lblMoreInfos"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.cmdAddMoreInfo, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdDeleteMoreInfo, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(590, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(159, 180)
        Me.TableLayoutPanel2.TabIndex = 2
        '
        'cmdAddMoreInfo
        '
        Me.cmdAddMoreInfo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdAddMoreInfo.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddMoreInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddMoreInfo.Enabled = False
        Me.cmdAddMoreInfo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddMoreInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddMoreInfo.Location = New System.Drawing.Point(27, 60)
        Me.cmdAddMoreInfo.Name = "cmdAddMoreInfo"
        Me.cmdAddMoreInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddMoreInfo.Size = New System.Drawing.Size(105, 27)
        Me.cmdAddMoreInfo.TabIndex = 20
        Me.cmdAddMoreInfo.Text = "Add"
        Me.cmdAddMoreInfo.UseVisualStyleBackColor = True
        '
        'cmdDeleteMoreInfo
        '
        Me.cmdDeleteMoreInfo.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdDeleteMoreInfo.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDeleteMoreInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDeleteMoreInfo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeleteMoreInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDeleteMoreInfo.Location = New System.Drawing.Point(27, 93)
        Me.cmdDeleteMoreInfo.Name = "cmdDeleteMoreInfo"
        Me.cmdDeleteMoreInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDeleteMoreInfo.Size = New System.Drawing.Size(105, 27)
        Me.cmdDeleteMoreInfo.TabIndex = 21
        Me.cmdDeleteMoreInfo.Text = "Delete"
        Me.cmdDeleteMoreInfo.UseVisualStyleBackColor = True
        '
        'mdiPaymentType
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(784, 581)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.fraId)
        Me.Controls.Add(Me.SSTab1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 27)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(607, 457)
        Me.Name = "mdiPaymentType"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "mdiPaymentType"
        Me.fraId.ResumeLayout(False)
        Me.fraId.PerformLayout()
        CType(Me.picPaymentType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me._SSTab1_TabPage0.PerformLayout()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskOrder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskTape, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraCurrency.ResumeLayout(False)
        Me.fraCurrency.PerformLayout()
        CType(Me.GCmbCurrency, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.ListMoreInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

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
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents picPaymentType As System.Windows.Forms.PictureBox
    Public WithEvents mskCode As GXMask.GMask
    Public WithEvents lblCodeValue As System.Windows.Forms.Label
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents fraId As System.Windows.Forms.GroupBox
    Public WithEvents lblTape As System.Windows.Forms.Label
    Public WithEvents lblOrder As System.Windows.Forms.Label
    Public WithEvents lblLabel As System.Windows.Forms.Label
    Public WithEvents mskLabel As GXMask.GMask
    Public WithEvents mskOrder As GXMask.GMask
    Public WithEvents mskTape As GXMask.GMask
    Public WithEvents chkSale As System.Windows.Forms.CheckBox
    Public WithEvents chkCash As System.Windows.Forms.CheckBox
    Public WithEvents chkMainCurrency As System.Windows.Forms.CheckBox
    Public WithEvents chkEditCur As System.Windows.Forms.CheckBox
    Public WithEvents lblCurrency As System.Windows.Forms.Label
    Public WithEvents fraCurrency As System.Windows.Forms.GroupBox
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents lstMoreInfo As System.Windows.Forms.ListBox
    Public WithEvents cmdDeleteMoreInfo As System.Windows.Forms.Button
    Public WithEvents cmdAddMoreInfo As System.Windows.Forms.Button
    Public WithEvents lblMorenfoLink As System.Windows.Forms.Label
    Public WithEvents lblMoreInfos As System.Windows.Forms.Label
    Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents SSTab1 As System.Windows.Forms.TabControl
	Friend WithEvents lblCompany As System.Windows.Forms.Label
    Friend WithEvents GCmbCurrency As GXComboBox.GComboBox
	Friend WithEvents lblCompanyCode As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents chkUseCashDrawer As System.Windows.Forms.CheckBox
    Friend WithEvents ListMoreInfo As C1.Win.C1TrueDBGrid.C1TrueDBGrid
#End Region
End Class

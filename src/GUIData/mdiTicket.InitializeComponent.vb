Partial Friend Class mdiTicket
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiTicket))
		Me.cmdHelp = New System.Windows.Forms.Button
		Me.SSTab1 = New System.Windows.Forms.TabControl
		Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage
		Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
		Me.fraCalculMode = New System.Windows.Forms.GroupBox
		Me.pnlReferenceList = New System.Windows.Forms.Panel
		Me.GcmbRefDate = New GXCombo.GCombo
		Me.lblRefDate = New System.Windows.Forms.Label
		Me.lblCalculMode = New System.Windows.Forms.Label
		Me.pnlValidityFixedDate = New System.Windows.Forms.Panel
		Me.lblValidityFixedDate = New System.Windows.Forms.Label
		Me.mskDate = New GXMask.GMask
		Me.chkEndSeason = New System.Windows.Forms.CheckBox
		Me.cmbCalculMode = New System.Windows.Forms.ComboBox
		Me.chkMultValidDate = New GXCheckBox.GCheckBox
		Me.pnlValidityTicket = New System.Windows.Forms.Panel
		Me.chkWithoutUsage = New System.Windows.Forms.CheckBox
		Me.GEComboDuration = New GXECombo.GECombo
		Me.lblValidityDuration = New System.Windows.Forms.Label
		Me.mskDuration = New GXNumeric.GNumeric
		Me.fraValid = New System.Windows.Forms.GroupBox
		Me.chkMultTomorrowSaleAllowed = New GXCheckBox.GCheckBox
		Me.chkTomorrowSaleAllowed = New System.Windows.Forms.CheckBox
		Me.chkMultCalendar = New GXCheckBox.GCheckBox
		Me.chkMultValid = New GXCheckBox.GCheckBox
		Me.chkValid = New System.Windows.Forms.CheckBox
		Me.GComboCalendar = New GXComboBox.GComboBox
		Me.GEcmbSaleValidityRule = New GXECombo.GECombo
		Me.lblSaleValidityRule = New System.Windows.Forms.Label
		Me.lblCalendar = New System.Windows.Forms.Label
		Me.fraTariffing = New System.Windows.Forms.GroupBox
		Me.chkUsedForStock = New System.Windows.Forms.CheckBox
		Me.lblPriceMode = New System.Windows.Forms.Label
		Me.optManualUnit = New System.Windows.Forms.RadioButton
		Me.optAutoPrice = New System.Windows.Forms.RadioButton
		Me.optManualPrice = New System.Windows.Forms.RadioButton
		Me.chkMultPrice = New GXCheckBox.GCheckBox
		Me.chkMultTaxCode = New GXCheckBox.GCheckBox
		Me.chkMultProrataPrice = New GXCheckBox.GCheckBox
		Me.chkMultDefaultPrice = New GXCheckBox.GCheckBox
		Me.chkDefaultPrice = New System.Windows.Forms.CheckBox
		Me.chkProrataPrice = New System.Windows.Forms.CheckBox
		Me.GComboTax = New GXComboBox.GComboBox
		Me.lblTax = New System.Windows.Forms.Label
		Me.chkDiscount = New System.Windows.Forms.CheckBox
		Me.chkMultDiscount = New GXCheckBox.GCheckBox
		Me.lblLabel = New System.Windows.Forms.Label
		Me.lblMaxUnit = New System.Windows.Forms.Label
		Me.mskMaxUnit = New GXMask.GMask
		Me.mskLabel = New GXMask.GMask
		Me.cmdNamesManager = New System.Windows.Forms.Button
		Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage
		Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
		Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel
		Me.cmdDeletePrint = New System.Windows.Forms.Button
		Me.cmdAddPrint = New System.Windows.Forms.Button
		Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel
		Me.cmdDelSupport = New System.Windows.Forms.Button
		Me.cmdAddSupport = New System.Windows.Forms.Button
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.lstSupportAll = New System.Windows.Forms.ListBox
		Me.lblSupportAll = New System.Windows.Forms.Label
		Me.chkMultSupport = New GXCheckBox.GCheckBox
		Me.Panel6 = New System.Windows.Forms.Panel
		Me.ListPrint = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
		Me.lblPrintingFormatTicket = New System.Windows.Forms.Label
		Me.picFormat = New System.Windows.Forms.PictureBox
		Me.Panel4 = New System.Windows.Forms.Panel
		Me.lstPrint = New System.Windows.Forms.ListBox
		Me.lblPrintingFormat = New System.Windows.Forms.Label
		Me.chkMultPrint = New GXCheckBox.GCheckBox
		Me.Panel3 = New System.Windows.Forms.Panel
		Me.lstSupportIn = New System.Windows.Forms.CheckedListBox
		Me.lblSupportIn = New System.Windows.Forms.Label
		Me.picSupport = New System.Windows.Forms.PictureBox
		Me.GComboDuplicatePrintingFormat = New GXComboBox.GComboBox
		Me.lblDuplicatePrintingFormat = New System.Windows.Forms.Label
		Me.chkMultDuplicatePrintingFormat = New GXCheckBox.GCheckBox
		Me.chkDuplicate = New System.Windows.Forms.CheckBox
		Me.chkMultDuplicate = New GXCheckBox.GCheckBox
		Me.chkMultPrintable = New GXCheckBox.GCheckBox
		Me.chkPrintable = New System.Windows.Forms.CheckBox
		Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage
		Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel
		Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel
		Me.CmdDeleteCPrint = New System.Windows.Forms.Button
		Me.cmdAddCPrint = New System.Windows.Forms.Button
		Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel
		Me.cmdDelCSupport = New System.Windows.Forms.Button
		Me.cmdAddCSupport = New System.Windows.Forms.Button
		Me.Panel7 = New System.Windows.Forms.Panel
		Me.lstCSupportAll = New System.Windows.Forms.ListBox
		Me.lblCSupportAll = New System.Windows.Forms.Label
		Me.chkMultCSupport = New GXCheckBox.GCheckBox
		Me.Panel10 = New System.Windows.Forms.Panel
		Me.ListCPrint = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
		Me.lblCPrintingFormatTicket = New System.Windows.Forms.Label
		Me.picCFormat = New System.Windows.Forms.PictureBox
		Me.Panel11 = New System.Windows.Forms.Panel
		Me.lstCPrint = New System.Windows.Forms.ListBox
		Me.lblCPrintingFormat = New System.Windows.Forms.Label
		Me.chkMultCPrint = New GXCheckBox.GCheckBox
		Me.Panel9 = New System.Windows.Forms.Panel
		Me.lstCSupportIn = New System.Windows.Forms.CheckedListBox
		Me.lblCSupportIn = New System.Windows.Forms.Label
		Me.picCSupport = New System.Windows.Forms.PictureBox
		Me.chkRetraining = New System.Windows.Forms.CheckBox
		Me.chkMultRetraining = New GXCheckBox.GCheckBox
		Me.chkMultCDuplicate = New GXCheckBox.GCheckBox
		Me.chkCDuplicate = New System.Windows.Forms.CheckBox
		Me._SSTab1_TabPage3 = New System.Windows.Forms.TabPage
		Me.TableLayoutPanel8 = New System.Windows.Forms.TableLayoutPanel
		Me.Panel5 = New System.Windows.Forms.Panel
		Me.TDBGridLinkTicket = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
		Me.lblTicketLink = New System.Windows.Forms.Label
		Me.picLinkTicket = New System.Windows.Forms.PictureBox
		Me.Panel2 = New System.Windows.Forms.Panel
		Me.chkLinkedCancelable = New System.Windows.Forms.CheckBox
		Me.chkFilterOUT = New System.Windows.Forms.CheckBox
		Me.lblTickets = New System.Windows.Forms.Label
		Me.chkMultLinkTicket = New GXCheckBox.GCheckBox
		Me.txtFilterOut = New System.Windows.Forms.TextBox
		Me.lstTicket = New GXListBox.GListBox
		Me.TableLayoutPanel9 = New System.Windows.Forms.TableLayoutPanel
		Me.cmdAddLink = New System.Windows.Forms.Button
		Me.cmdDeleteLink = New System.Windows.Forms.Button
		Me._SSTab1_TabPage4 = New System.Windows.Forms.TabPage
		Me.TableLayoutPanel11 = New System.Windows.Forms.TableLayoutPanel
		Me.Panel8 = New System.Windows.Forms.Panel
		Me.lstMoreInfo = New GXListBox.GListBox
		Me.lblMoreInfos = New System.Windows.Forms.Label
		Me.chkMultMI = New GXCheckBox.GCheckBox
		Me.Panel12 = New System.Windows.Forms.Panel
		Me.ListMoreInfo = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
		Me.lblMorenfolink = New System.Windows.Forms.Label
		Me.picInfo = New System.Windows.Forms.PictureBox
		Me.TableLayoutPanel10 = New System.Windows.Forms.TableLayoutPanel
		Me.cmdAddMoreInfo = New System.Windows.Forms.Button
		Me.cmdDeleteMoreInfo = New System.Windows.Forms.Button
		Me.chkB2CRequired = New System.Windows.Forms.CheckBox
		Me.chkMultB2CRequired = New GXCheckBox.GCheckBox
		Me._SSTab1_TabPage5 = New System.Windows.Forms.TabPage
		Me.fraDepositRequired = New System.Windows.Forms.GroupBox
		Me.chkDepositRequired = New System.Windows.Forms.CheckBox
		Me.chkMultDepositRequired = New GXCheckBox.GCheckBox
		Me.fraAccessPermissionType = New System.Windows.Forms.GroupBox
		Me.chkPaylaterContractRefund = New GXCheckBox.GCheckBox
		Me.chkPaylaterContractOver = New GXCheckBox.GCheckBox
		Me.mskNumberOfMinuteUnits = New GXMask.GMask
		Me.GEcmbPaylaterContractRefundType = New GXECombo.GECombo
		Me.GEcmbPaylaterContractOverType = New GXECombo.GECombo
		Me.gcmbPaylaterContractRefund = New GXComboBox.GComboBox
		Me.gcmbPaylaterContractOver = New GXComboBox.GComboBox
		Me.lblPaylaterContractRefund = New System.Windows.Forms.Label
		Me.lblPaylaterContractOver = New System.Windows.Forms.Label
		Me.chkDeposit = New System.Windows.Forms.CheckBox()
		Me.chkDepositAllowed = New GXCheckBox.GCheckBox()
		Me.chkNumberOfUnits = New GXCheckBox.GCheckBox()
		Me.lblNumberOfUnits = New System.Windows.Forms.Label
		Me.mskNumberOfUnits = New GXMask.GMask
		Me.gcmbPermissionType = New System.Windows.Forms.ComboBox
		Me.chkPermissionType = New GXCheckBox.GCheckBox
		Me.lblPermissionType = New System.Windows.Forms.Label
		Me.fraReloading = New System.Windows.Forms.GroupBox
		Me.chkReloadTicketGroup = New GXCheckBox.GCheckBox
		Me.gcmbReloadTicketGroup = New GXComboBox.GComboBox
		Me.lblReloadTicketGroup = New System.Windows.Forms.Label
		Me.fraRefundTicket = New System.Windows.Forms.GroupBox
		Me.chkMultiRefundTicket = New GXCheckBox.GCheckBox
		Me.GcmbRefunfdTicket = New GXComboBox.GComboBox
		Me.lblRefundTicket = New System.Windows.Forms.Label
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOk = New System.Windows.Forms.Button
		Me.fraId = New System.Windows.Forms.GroupBox
		Me.picPT = New System.Windows.Forms.PictureBox
		Me.lblCompanyCode = New System.Windows.Forms.Label
		Me.lblCompany = New System.Windows.Forms.Label
		Me.picTicket = New System.Windows.Forms.PictureBox
		Me.lstCodes = New System.Windows.Forms.ListBox
		Me.lblCodeValue = New System.Windows.Forms.Label
		Me.lblvalMinUnit = New System.Windows.Forms.Label
		Me.lblCodes = New System.Windows.Forms.Label
		Me.lblCode = New System.Windows.Forms.Label
		Me.lblMinUnit = New System.Windows.Forms.Label
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.panelValidationButtons = New System.Windows.Forms.FlowLayoutPanel
		Me.SSTab1.SuspendLayout()
		Me._SSTab1_TabPage0.SuspendLayout()
		Me.TableLayoutPanel1.SuspendLayout()
		Me.fraCalculMode.SuspendLayout()
		Me.pnlReferenceList.SuspendLayout()
		CType(Me.GcmbRefDate, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.pnlValidityFixedDate.SuspendLayout()
		CType(Me.mskDate, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.pnlValidityTicket.SuspendLayout()
		CType(Me.GEComboDuration, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskDuration, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraValid.SuspendLayout()
		CType(Me.GComboCalendar, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GEcmbSaleValidityRule, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraTariffing.SuspendLayout()
		CType(Me.GComboTax, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskMaxUnit, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._SSTab1_TabPage1.SuspendLayout()
		Me.TableLayoutPanel2.SuspendLayout()
		Me.TableLayoutPanel5.SuspendLayout()
		Me.TableLayoutPanel4.SuspendLayout()
		Me.Panel1.SuspendLayout()
		Me.Panel6.SuspendLayout()
		CType(Me.ListPrint, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.picFormat, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel4.SuspendLayout()
		Me.Panel3.SuspendLayout()
		CType(Me.picSupport, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GComboDuplicatePrintingFormat, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._SSTab1_TabPage2.SuspendLayout()
		Me.TableLayoutPanel3.SuspendLayout()
		Me.TableLayoutPanel7.SuspendLayout()
		Me.TableLayoutPanel6.SuspendLayout()
		Me.Panel7.SuspendLayout()
		Me.Panel10.SuspendLayout()
		CType(Me.ListCPrint, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.picCFormat, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel11.SuspendLayout()
		Me.Panel9.SuspendLayout()
		CType(Me.picCSupport, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._SSTab1_TabPage3.SuspendLayout()
		Me.TableLayoutPanel8.SuspendLayout()
		Me.Panel5.SuspendLayout()
		CType(Me.TDBGridLinkTicket, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.picLinkTicket, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel2.SuspendLayout()
		Me.TableLayoutPanel9.SuspendLayout()
		Me._SSTab1_TabPage4.SuspendLayout()
		Me.TableLayoutPanel11.SuspendLayout()
		Me.Panel8.SuspendLayout()
		Me.Panel12.SuspendLayout()
		CType(Me.ListMoreInfo, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.picInfo, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TableLayoutPanel10.SuspendLayout()
		Me._SSTab1_TabPage5.SuspendLayout()
		Me.fraDepositRequired.SuspendLayout()
		Me.fraAccessPermissionType.SuspendLayout()
		CType(Me.mskNumberOfMinuteUnits, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GEcmbPaylaterContractRefundType, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GEcmbPaylaterContractOverType, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.gcmbPaylaterContractRefund, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.gcmbPaylaterContractOver, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskNumberOfUnits, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraReloading.SuspendLayout()
		CType(Me.gcmbReloadTicketGroup, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraRefundTicket.SuspendLayout()
		CType(Me.GcmbRefunfdTicket, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraId.SuspendLayout()
		CType(Me.picPT, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.picTicket, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.panelValidationButtons.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdHelp
		'
		Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdHelp.Location = New System.Drawing.Point(695, 3)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
		Me.cmdHelp.TabIndex = 4
		Me.cmdHelp.Text = "A&ide"
		Me.cmdHelp.UseVisualStyleBackColor = True
		'
		'SSTab1
		'
		Me.SSTab1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage3)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage4)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage5)
		Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1.ItemSize = New System.Drawing.Size(42, 25)
		Me.SSTab1.Location = New System.Drawing.Point(5, 64)
		Me.SSTab1.Name = "SSTab1"
		Me.SSTab1.SelectedIndex = 0
		Me.SSTab1.Size = New System.Drawing.Size(1103, 601)
		Me.SSTab1.TabIndex = 1
		'
		'_SSTab1_TabPage0
		'
		Me._SSTab1_TabPage0.Controls.Add(Me.TableLayoutPanel1)
		Me._SSTab1_TabPage0.Controls.Add(Me.lblLabel)
		Me._SSTab1_TabPage0.Controls.Add(Me.lblMaxUnit)
		Me._SSTab1_TabPage0.Controls.Add(Me.mskMaxUnit)
		Me._SSTab1_TabPage0.Controls.Add(Me.mskLabel)
		Me._SSTab1_TabPage0.Controls.Add(Me.cmdNamesManager)
		Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 29)
		Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
		Me._SSTab1_TabPage0.Size = New System.Drawing.Size(1095, 568)
		Me._SSTab1_TabPage0.TabIndex = 0
		Me._SSTab1_TabPage0.Text = "&Caractéristiques"
		'
		'TableLayoutPanel1
		'
		Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
		Me.TableLayoutPanel1.ColumnCount = 2
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.47306!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 59.52694!))
		Me.TableLayoutPanel1.Controls.Add(Me.fraCalculMode, 1, 0)
		Me.TableLayoutPanel1.Controls.Add(Me.fraValid, 1, 1)
		Me.TableLayoutPanel1.Controls.Add(Me.fraTariffing, 0, 0)
		Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 45)
		Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
		Me.TableLayoutPanel1.RowCount = 2
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 166.0!))
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel1.Size = New System.Drawing.Size(1086, 520)
		Me.TableLayoutPanel1.TabIndex = 8
		'
		'fraCalculMode
		'
		Me.fraCalculMode.BackColor = System.Drawing.SystemColors.Control
		Me.fraCalculMode.Controls.Add(Me.pnlReferenceList)
		Me.fraCalculMode.Controls.Add(Me.lblCalculMode)
		Me.fraCalculMode.Controls.Add(Me.pnlValidityFixedDate)
		Me.fraCalculMode.Controls.Add(Me.cmbCalculMode)
		Me.fraCalculMode.Controls.Add(Me.chkMultValidDate)
		Me.fraCalculMode.Controls.Add(Me.pnlValidityTicket)
		Me.fraCalculMode.Dock = System.Windows.Forms.DockStyle.Fill
		Me.fraCalculMode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraCalculMode.Location = New System.Drawing.Point(442, 3)
		Me.fraCalculMode.Name = "fraCalculMode"
		Me.fraCalculMode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraCalculMode.Size = New System.Drawing.Size(641, 160)
		Me.fraCalculMode.TabIndex = 6
		Me.fraCalculMode.TabStop = False
		Me.fraCalculMode.Text = "Date de fin de validité"
		Me.fraCalculMode.UseCompatibleTextRendering = True
		'
		'pnlReferenceList
		'
		Me.pnlReferenceList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.pnlReferenceList.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.pnlReferenceList.Controls.Add(Me.GcmbRefDate)
		Me.pnlReferenceList.Controls.Add(Me.lblRefDate)
		Me.pnlReferenceList.Location = New System.Drawing.Point(13, 78)
		Me.pnlReferenceList.Name = "pnlReferenceList"
		Me.pnlReferenceList.Size = New System.Drawing.Size(608, 38)
		Me.pnlReferenceList.TabIndex = 29
		'
		'GcmbRefDate
		'
		Me.GcmbRefDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GcmbRefDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.GcmbRefDate.BoundColumn = Nothing
		Me.GcmbRefDate.BoundText = ""
		Me.GcmbRefDate.DSN = Nothing
		Me.GcmbRefDate.FontSize = CType(10, Short)
		Me.GcmbRefDate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.GcmbRefDate.GEnabled = True
		Me.GcmbRefDate.ListField = Nothing
		Me.GcmbRefDate.Location = New System.Drawing.Point(99, 5)
		Me.GcmbRefDate.Mask = Nothing
		Me.GcmbRefDate.MaxLength = CType(0, Short)
		Me.GcmbRefDate.Name = "GcmbRefDate"
		Me.GcmbRefDate.SelectedIndex = -1
		Me.GcmbRefDate.Size = New System.Drawing.Size(501, 24)
		Me.GcmbRefDate.SQL = Nothing
		Me.GcmbRefDate.TabIndex = 54
		Me.GcmbRefDate.Tabul = True
		Me.GcmbRefDate.TextProportion = 0.22
		Me.GcmbRefDate.UpperLower = False
		Me.GcmbRefDate.VisibleText = True
		'
		'lblRefDate
		'
		Me.lblRefDate.AutoSize = True
		Me.lblRefDate.Location = New System.Drawing.Point(19, 10)
		Me.lblRefDate.Name = "lblRefDate"
		Me.lblRefDate.Size = New System.Drawing.Size(75, 16)
		Me.lblRefDate.TabIndex = 33
		Me.lblRefDate.Text = "lblRefDate :"
		'
		'lblCalculMode
		'
		Me.lblCalculMode.AutoSize = True
		Me.lblCalculMode.BackColor = System.Drawing.SystemColors.Control
		Me.lblCalculMode.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCalculMode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCalculMode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCalculMode.Location = New System.Drawing.Point(35, 28)
		Me.lblCalculMode.Name = "lblCalculMode"
		Me.lblCalculMode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCalculMode.Size = New System.Drawing.Size(53, 16)
		Me.lblCalculMode.TabIndex = 1
		Me.lblCalculMode.Text = "&Libellé :"
		'
		'pnlValidityFixedDate
		'
		Me.pnlValidityFixedDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.pnlValidityFixedDate.Controls.Add(Me.lblValidityFixedDate)
		Me.pnlValidityFixedDate.Controls.Add(Me.mskDate)
		Me.pnlValidityFixedDate.Controls.Add(Me.chkEndSeason)
		Me.pnlValidityFixedDate.Location = New System.Drawing.Point(11, 71)
		Me.pnlValidityFixedDate.Name = "pnlValidityFixedDate"
		Me.pnlValidityFixedDate.Size = New System.Drawing.Size(350, 48)
		Me.pnlValidityFixedDate.TabIndex = 28
		'
		'lblValidityFixedDate
		'
		Me.lblValidityFixedDate.AutoSize = True
		Me.lblValidityFixedDate.BackColor = System.Drawing.SystemColors.Control
		Me.lblValidityFixedDate.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblValidityFixedDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblValidityFixedDate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblValidityFixedDate.Location = New System.Drawing.Point(25, 3)
		Me.lblValidityFixedDate.Name = "lblValidityFixedDate"
		Me.lblValidityFixedDate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblValidityFixedDate.Size = New System.Drawing.Size(53, 16)
		Me.lblValidityFixedDate.TabIndex = 0
		Me.lblValidityFixedDate.Text = "&Libellé :"
		'
		'mskDate
		'
		Me.mskDate.BackColor = System.Drawing.SystemColors.Window
		Me.mskDate.BorderStyle = CType(1, Short)
		Me.mskDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskDate.FontBold = False
		Me.mskDate.FontSize = CType(10, Short)
		Me.mskDate.GEnabled = True
		Me.mskDate.Location = New System.Drawing.Point(103, 0)
		Me.mskDate.Mask = "##/##/####"
		Me.mskDate.MaxLength = CType(0, Short)
		Me.mskDate.Name = "mskDate"
		Me.mskDate.PasswordChar = Nothing
		Me.mskDate.PromptInclude = True
		Me.mskDate.Size = New System.Drawing.Size(125, 23)
		Me.mskDate.TabIndex = 1
		Me.mskDate.UpperLower = True
		'
		'chkEndSeason
		'
		Me.chkEndSeason.BackColor = System.Drawing.SystemColors.Control
		Me.chkEndSeason.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkEndSeason.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkEndSeason.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkEndSeason.Location = New System.Drawing.Point(103, 26)
		Me.chkEndSeason.Name = "chkEndSeason"
		Me.chkEndSeason.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkEndSeason.Size = New System.Drawing.Size(235, 22)
		Me.chkEndSeason.TabIndex = 2
		Me.chkEndSeason.Text = "&Fin de saison"
		Me.chkEndSeason.UseVisualStyleBackColor = False
		'
		'cmbCalculMode
		'
		Me.cmbCalculMode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmbCalculMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbCalculMode.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbCalculMode.FormattingEnabled = True
		Me.cmbCalculMode.Location = New System.Drawing.Point(114, 24)
		Me.cmbCalculMode.Name = "cmbCalculMode"
		Me.cmbCalculMode.Size = New System.Drawing.Size(499, 24)
		Me.cmbCalculMode.TabIndex = 2
		'
		'chkMultValidDate
		'
		Me.chkMultValidDate.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultValidDate.ImageIndex = 0
		Me.chkMultValidDate.Location = New System.Drawing.Point(11, 29)
		Me.chkMultValidDate.Name = "chkMultValidDate"
		Me.chkMultValidDate.RedGreenMode = True
		Me.chkMultValidDate.Size = New System.Drawing.Size(16, 16)
		Me.chkMultValidDate.TabIndex = 0
		Me.chkMultValidDate.Visible = False
		'
		'pnlValidityTicket
		'
		Me.pnlValidityTicket.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.pnlValidityTicket.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.pnlValidityTicket.Controls.Add(Me.chkWithoutUsage)
		Me.pnlValidityTicket.Controls.Add(Me.GEComboDuration)
		Me.pnlValidityTicket.Controls.Add(Me.lblValidityDuration)
		Me.pnlValidityTicket.Controls.Add(Me.mskDuration)
		Me.pnlValidityTicket.Location = New System.Drawing.Point(17, 70)
		Me.pnlValidityTicket.Name = "pnlValidityTicket"
		Me.pnlValidityTicket.Size = New System.Drawing.Size(602, 50)
		Me.pnlValidityTicket.TabIndex = 3
		'
		'chkWithoutUsage
		'
		Me.chkWithoutUsage.BackColor = System.Drawing.SystemColors.Control
		Me.chkWithoutUsage.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkWithoutUsage.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkWithoutUsage.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkWithoutUsage.Location = New System.Drawing.Point(98, 27)
		Me.chkWithoutUsage.Name = "chkWithoutUsage"
		Me.chkWithoutUsage.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkWithoutUsage.Size = New System.Drawing.Size(273, 24)
		Me.chkWithoutUsage.TabIndex = 3
		Me.chkWithoutUsage.Text = "&Ne pas tenir compte de l'usage"
		Me.chkWithoutUsage.UseVisualStyleBackColor = False
		'
		'GEComboDuration
		'
		Me.GEComboDuration.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GEComboDuration.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.GEComboDuration.BoundText = ""
		Me.GEComboDuration.DatabaseName = Nothing
		Me.GEComboDuration.Domain = "0"
		Me.GEComboDuration.EmptyAllowed = False
		Me.GEComboDuration.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GEComboDuration.FontSize = 10
		Me.GEComboDuration.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.GEComboDuration.GEnabled = True
		Me.GEComboDuration.Language = Nothing
		Me.GEComboDuration.Location = New System.Drawing.Point(164, 1)
		Me.GEComboDuration.Name = "GEComboDuration"
		Me.GEComboDuration.Size = New System.Drawing.Size(432, 24)
		Me.GEComboDuration.TabIndex = 2
		'
		'lblValidityDuration
		'
		Me.lblValidityDuration.AutoSize = True
		Me.lblValidityDuration.BackColor = System.Drawing.SystemColors.Control
		Me.lblValidityDuration.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblValidityDuration.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblValidityDuration.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblValidityDuration.Location = New System.Drawing.Point(19, 4)
		Me.lblValidityDuration.Name = "lblValidityDuration"
		Me.lblValidityDuration.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblValidityDuration.Size = New System.Drawing.Size(53, 16)
		Me.lblValidityDuration.TabIndex = 0
		Me.lblValidityDuration.Text = "&Libellé :"
		'
		'mskDuration
		'
		Me.mskDuration.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.mskDuration.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskDuration.FontSize = CType(10, Short)
		Me.mskDuration.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.mskDuration.GAllowEmpty = False
		Me.mskDuration.GEnabled = True
		Me.mskDuration.Location = New System.Drawing.Point(98, 1)
		Me.mskDuration.Name = "mskDuration"
		Me.mskDuration.Negative = False
		Me.mskDuration.Size = New System.Drawing.Size(63, 23)
		Me.mskDuration.TabIndex = 1
		Me.mskDuration.ViewFormat = "##,##0.00"
		'
		'fraValid
		'
		Me.fraValid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraValid.BackColor = System.Drawing.SystemColors.Control
		Me.fraValid.Controls.Add(Me.chkMultTomorrowSaleAllowed)
		Me.fraValid.Controls.Add(Me.chkTomorrowSaleAllowed)
		Me.fraValid.Controls.Add(Me.chkMultCalendar)
		Me.fraValid.Controls.Add(Me.chkMultValid)
		Me.fraValid.Controls.Add(Me.chkValid)
		Me.fraValid.Controls.Add(Me.GComboCalendar)
		Me.fraValid.Controls.Add(Me.GEcmbSaleValidityRule)
		Me.fraValid.Controls.Add(Me.lblSaleValidityRule)
		Me.fraValid.Controls.Add(Me.lblCalendar)
		Me.fraValid.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraValid.Location = New System.Drawing.Point(442, 169)
		Me.fraValid.Name = "fraValid"
		Me.fraValid.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraValid.Size = New System.Drawing.Size(641, 348)
		Me.fraValid.TabIndex = 7
		Me.fraValid.TabStop = False
		Me.fraValid.Text = "Autorisation de vente"
		Me.fraValid.UseCompatibleTextRendering = True
		'
		'chkMultTomorrowSaleAllowed
		'
		Me.chkMultTomorrowSaleAllowed.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultTomorrowSaleAllowed.ImageIndex = 0
		Me.chkMultTomorrowSaleAllowed.Location = New System.Drawing.Point(12, 158)
		Me.chkMultTomorrowSaleAllowed.Name = "chkMultTomorrowSaleAllowed"
		Me.chkMultTomorrowSaleAllowed.RedGreenMode = True
		Me.chkMultTomorrowSaleAllowed.Size = New System.Drawing.Size(16, 16)
		Me.chkMultTomorrowSaleAllowed.TabIndex = 34
		Me.chkMultTomorrowSaleAllowed.Visible = False
		'
		'chkTomorrowSaleAllowed
		'
		Me.chkTomorrowSaleAllowed.BackColor = System.Drawing.SystemColors.Control
		Me.chkTomorrowSaleAllowed.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkTomorrowSaleAllowed.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkTomorrowSaleAllowed.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkTomorrowSaleAllowed.Location = New System.Drawing.Point(114, 156)
		Me.chkTomorrowSaleAllowed.Name = "chkTomorrowSaleAllowed"
		Me.chkTomorrowSaleAllowed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkTomorrowSaleAllowed.Size = New System.Drawing.Size(328, 20)
		Me.chkTomorrowSaleAllowed.TabIndex = 35
		Me.chkTomorrowSaleAllowed.Text = "Tomorrow Sale Allowed"
		Me.chkTomorrowSaleAllowed.UseVisualStyleBackColor = False
		'
		'chkMultCalendar
		'
		Me.chkMultCalendar.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultCalendar.ImageIndex = 0
		Me.chkMultCalendar.Location = New System.Drawing.Point(12, 65)
		Me.chkMultCalendar.Name = "chkMultCalendar"
		Me.chkMultCalendar.RedGreenMode = True
		Me.chkMultCalendar.Size = New System.Drawing.Size(16, 16)
		Me.chkMultCalendar.TabIndex = 29
		Me.chkMultCalendar.Visible = False
		'
		'chkMultValid
		'
		Me.chkMultValid.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultValid.ImageIndex = 0
		Me.chkMultValid.Location = New System.Drawing.Point(12, 27)
		Me.chkMultValid.Name = "chkMultValid"
		Me.chkMultValid.RedGreenMode = True
		Me.chkMultValid.Size = New System.Drawing.Size(16, 16)
		Me.chkMultValid.TabIndex = 27
		Me.chkMultValid.Visible = False
		'
		'chkValid
		'
		Me.chkValid.BackColor = System.Drawing.SystemColors.Control
		Me.chkValid.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkValid.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkValid.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkValid.Location = New System.Drawing.Point(114, 25)
		Me.chkValid.Name = "chkValid"
		Me.chkValid.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkValid.Size = New System.Drawing.Size(113, 20)
		Me.chkValid.TabIndex = 28
		Me.chkValid.Text = "&Valide"
		Me.chkValid.UseVisualStyleBackColor = False
		'
		'GComboCalendar
		'
		Me.GComboCalendar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GComboCalendar.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.GComboCalendar.FontSize = CType(10, Short)
		Me.GComboCalendar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.GComboCalendar.GEnabled = True
		Me.GComboCalendar.Location = New System.Drawing.Point(114, 60)
		Me.GComboCalendar.Mask = Nothing
		Me.GComboCalendar.MaxLength = CType(5, Short)
		Me.GComboCalendar.Name = "GComboCalendar"
		Me.GComboCalendar.SelectedIndex = -1
		Me.GComboCalendar.SelectedItem = Nothing
		Me.GComboCalendar.Size = New System.Drawing.Size(499, 26)
		Me.GComboCalendar.TabIndex = 31
		Me.GComboCalendar.Tabul = True
		Me.GComboCalendar.TextProportion = 0.22
		Me.GComboCalendar.UpperLower = False
		Me.GComboCalendar.VisibleText = True
		'
		'GEcmbSaleValidityRule
		'
		Me.GEcmbSaleValidityRule.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GEcmbSaleValidityRule.BoundText = ""
		Me.GEcmbSaleValidityRule.DatabaseName = Nothing
		Me.GEcmbSaleValidityRule.Domain = "0"
		Me.GEcmbSaleValidityRule.EmptyAllowed = False
		Me.GEcmbSaleValidityRule.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GEcmbSaleValidityRule.FontSize = 10
		Me.GEcmbSaleValidityRule.GEnabled = True
		Me.GEcmbSaleValidityRule.Language = Nothing
		Me.GEcmbSaleValidityRule.Location = New System.Drawing.Point(114, 107)
		Me.GEcmbSaleValidityRule.Name = "GEcmbSaleValidityRule"
		Me.GEcmbSaleValidityRule.Size = New System.Drawing.Size(499, 27)
		Me.GEcmbSaleValidityRule.TabIndex = 33
		'
		'lblSaleValidityRule
		'
		Me.lblSaleValidityRule.AutoSize = True
		Me.lblSaleValidityRule.BackColor = System.Drawing.SystemColors.Control
		Me.lblSaleValidityRule.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSaleValidityRule.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSaleValidityRule.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSaleValidityRule.Location = New System.Drawing.Point(37, 112)
		Me.lblSaleValidityRule.Name = "lblSaleValidityRule"
		Me.lblSaleValidityRule.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSaleValidityRule.Size = New System.Drawing.Size(121, 16)
		Me.lblSaleValidityRule.TabIndex = 32
		Me.lblSaleValidityRule.Text = "lblSaleValidityRule :"
		'
		'lblCalendar
		'
		Me.lblCalendar.AutoSize = True
		Me.lblCalendar.BackColor = System.Drawing.SystemColors.Control
		Me.lblCalendar.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCalendar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCalendar.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCalendar.Location = New System.Drawing.Point(37, 65)
		Me.lblCalendar.Name = "lblCalendar"
		Me.lblCalendar.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCalendar.Size = New System.Drawing.Size(72, 16)
		Me.lblCalendar.TabIndex = 30
		Me.lblCalendar.Text = "C&alendrier:"
		'
		'fraTariffing
		'
		Me.fraTariffing.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraTariffing.BackColor = System.Drawing.SystemColors.Control
		Me.fraTariffing.Controls.Add(Me.chkUsedForStock)
		Me.fraTariffing.Controls.Add(Me.lblPriceMode)
		Me.fraTariffing.Controls.Add(Me.optManualUnit)
		Me.fraTariffing.Controls.Add(Me.optAutoPrice)
		Me.fraTariffing.Controls.Add(Me.optManualPrice)
		Me.fraTariffing.Controls.Add(Me.chkMultPrice)
		Me.fraTariffing.Controls.Add(Me.chkMultTaxCode)
		Me.fraTariffing.Controls.Add(Me.chkMultProrataPrice)
		Me.fraTariffing.Controls.Add(Me.chkMultDefaultPrice)
		Me.fraTariffing.Controls.Add(Me.chkDefaultPrice)
		Me.fraTariffing.Controls.Add(Me.chkProrataPrice)
		Me.fraTariffing.Controls.Add(Me.GComboTax)
		Me.fraTariffing.Controls.Add(Me.lblTax)
		Me.fraTariffing.Controls.Add(Me.chkDiscount)
		Me.fraTariffing.Controls.Add(Me.chkMultDiscount)
		Me.fraTariffing.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraTariffing.Location = New System.Drawing.Point(3, 3)
		Me.fraTariffing.Name = "fraTariffing"
		Me.fraTariffing.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TableLayoutPanel1.SetRowSpan(Me.fraTariffing, 2)
		Me.fraTariffing.Size = New System.Drawing.Size(433, 481)
		Me.fraTariffing.TabIndex = 5
		Me.fraTariffing.TabStop = False
		Me.fraTariffing.Text = "Tarification"
		Me.fraTariffing.UseCompatibleTextRendering = True
		'
		'chkUsedForStock
		'
		Me.chkUsedForStock.AutoSize = True
		Me.chkUsedForStock.Location = New System.Drawing.Point(31, 350)
		Me.chkUsedForStock.Name = "chkUsedForStock"
		Me.chkUsedForStock.Size = New System.Drawing.Size(113, 20)
		Me.chkUsedForStock.TabIndex = 17
		Me.chkUsedForStock.Text = "Used For Stock"
		Me.chkUsedForStock.UseVisualStyleBackColor = True
		'
		'lblPriceMode
		'
		Me.lblPriceMode.AutoSize = True
		Me.lblPriceMode.BackColor = System.Drawing.SystemColors.Control
		Me.lblPriceMode.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPriceMode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPriceMode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPriceMode.Location = New System.Drawing.Point(31, 208)
		Me.lblPriceMode.Name = "lblPriceMode"
		Me.lblPriceMode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPriceMode.Size = New System.Drawing.Size(89, 16)
		Me.lblPriceMode.TabIndex = 1
		Me.lblPriceMode.Text = "lblPriceMode :"
		'
		'optManualUnit
		'
		Me.optManualUnit.AutoSize = True
		Me.optManualUnit.BackColor = System.Drawing.SystemColors.Control
		Me.optManualUnit.Cursor = System.Windows.Forms.Cursors.Default
		Me.optManualUnit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optManualUnit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optManualUnit.Location = New System.Drawing.Point(31, 295)
		Me.optManualUnit.Name = "optManualUnit"
		Me.optManualUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optManualUnit.Size = New System.Drawing.Size(107, 20)
		Me.optManualUnit.TabIndex = 16
		Me.optManualUnit.TabStop = True
		Me.optManualUnit.Text = "optManualUnit"
		Me.optManualUnit.UseVisualStyleBackColor = False
		'
		'optAutoPrice
		'
		Me.optAutoPrice.AutoSize = True
		Me.optAutoPrice.BackColor = System.Drawing.SystemColors.Control
		Me.optAutoPrice.Cursor = System.Windows.Forms.Cursors.Default
		Me.optAutoPrice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optAutoPrice.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optAutoPrice.Location = New System.Drawing.Point(31, 235)
		Me.optAutoPrice.Name = "optAutoPrice"
		Me.optAutoPrice.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optAutoPrice.Size = New System.Drawing.Size(98, 20)
		Me.optAutoPrice.TabIndex = 13
		Me.optAutoPrice.TabStop = True
		Me.optAutoPrice.Text = "optAutoPrice"
		Me.optAutoPrice.UseVisualStyleBackColor = False
		'
		'optManualPrice
		'
		Me.optManualPrice.AutoSize = True
		Me.optManualPrice.BackColor = System.Drawing.SystemColors.Control
		Me.optManualPrice.Cursor = System.Windows.Forms.Cursors.Default
		Me.optManualPrice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optManualPrice.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optManualPrice.Location = New System.Drawing.Point(31, 263)
		Me.optManualPrice.Name = "optManualPrice"
		Me.optManualPrice.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optManualPrice.Size = New System.Drawing.Size(113, 20)
		Me.optManualPrice.TabIndex = 15
		Me.optManualPrice.TabStop = True
		Me.optManualPrice.Text = "optManualPrice"
		Me.optManualPrice.UseVisualStyleBackColor = False
		'
		'chkMultPrice
		'
		Me.chkMultPrice.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultPrice.ImageIndex = 0
		Me.chkMultPrice.Location = New System.Drawing.Point(9, 207)
		Me.chkMultPrice.Name = "chkMultPrice"
		Me.chkMultPrice.RedGreenMode = True
		Me.chkMultPrice.Size = New System.Drawing.Size(16, 16)
		Me.chkMultPrice.TabIndex = 12
		Me.chkMultPrice.Visible = False
		'
		'chkMultTaxCode
		'
		Me.chkMultTaxCode.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultTaxCode.ImageIndex = 0
		Me.chkMultTaxCode.Location = New System.Drawing.Point(9, 151)
		Me.chkMultTaxCode.Name = "chkMultTaxCode"
		Me.chkMultTaxCode.RedGreenMode = True
		Me.chkMultTaxCode.Size = New System.Drawing.Size(16, 16)
		Me.chkMultTaxCode.TabIndex = 9
		Me.chkMultTaxCode.Visible = False
		'
		'chkMultProrataPrice
		'
		Me.chkMultProrataPrice.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultProrataPrice.ImageIndex = 0
		Me.chkMultProrataPrice.Location = New System.Drawing.Point(9, 88)
		Me.chkMultProrataPrice.Name = "chkMultProrataPrice"
		Me.chkMultProrataPrice.RedGreenMode = True
		Me.chkMultProrataPrice.Size = New System.Drawing.Size(16, 16)
		Me.chkMultProrataPrice.TabIndex = 5
		Me.chkMultProrataPrice.Visible = False
		'
		'chkMultDefaultPrice
		'
		Me.chkMultDefaultPrice.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultDefaultPrice.ImageIndex = 0
		Me.chkMultDefaultPrice.Location = New System.Drawing.Point(9, 36)
		Me.chkMultDefaultPrice.Name = "chkMultDefaultPrice"
		Me.chkMultDefaultPrice.RedGreenMode = True
		Me.chkMultDefaultPrice.Size = New System.Drawing.Size(16, 16)
		Me.chkMultDefaultPrice.TabIndex = 3
		Me.chkMultDefaultPrice.Visible = False
		'
		'chkDefaultPrice
		'
		Me.chkDefaultPrice.BackColor = System.Drawing.SystemColors.Control
		Me.chkDefaultPrice.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkDefaultPrice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkDefaultPrice.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkDefaultPrice.Location = New System.Drawing.Point(31, 34)
		Me.chkDefaultPrice.Name = "chkDefaultPrice"
		Me.chkDefaultPrice.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkDefaultPrice.Size = New System.Drawing.Size(228, 25)
		Me.chkDefaultPrice.TabIndex = 4
		Me.chkDefaultPrice.Text = "Tarification par &défaut"
		Me.chkDefaultPrice.UseVisualStyleBackColor = False
		'
		'chkProrataPrice
		'
		Me.chkProrataPrice.BackColor = System.Drawing.SystemColors.Control
		Me.chkProrataPrice.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkProrataPrice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkProrataPrice.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkProrataPrice.Location = New System.Drawing.Point(31, 84)
		Me.chkProrataPrice.Name = "chkProrataPrice"
		Me.chkProrataPrice.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkProrataPrice.Size = New System.Drawing.Size(198, 25)
		Me.chkProrataPrice.TabIndex = 6
		Me.chkProrataPrice.Text = "Tarification par &prorata"
		Me.chkProrataPrice.UseVisualStyleBackColor = False
		'
		'GComboTax
		'
		Me.GComboTax.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GComboTax.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.GComboTax.FontSize = CType(10, Short)
		Me.GComboTax.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.GComboTax.GEnabled = True
		Me.GComboTax.Location = New System.Drawing.Point(31, 147)
		Me.GComboTax.Mask = Nothing
		Me.GComboTax.MaxLength = CType(5, Short)
		Me.GComboTax.Name = "GComboTax"
		Me.GComboTax.SelectedIndex = -1
		Me.GComboTax.SelectedItem = Nothing
		Me.GComboTax.Size = New System.Drawing.Size(396, 28)
		Me.GComboTax.TabIndex = 11
		Me.GComboTax.Tabul = True
		Me.GComboTax.TextProportion = 0.25
		Me.GComboTax.UpperLower = False
		Me.GComboTax.VisibleText = True
		'
		'lblTax
		'
		Me.lblTax.AutoSize = True
		Me.lblTax.BackColor = System.Drawing.SystemColors.Control
		Me.lblTax.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTax.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTax.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTax.Location = New System.Drawing.Point(30, 128)
		Me.lblTax.Name = "lblTax"
		Me.lblTax.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTax.Size = New System.Drawing.Size(115, 16)
		Me.lblTax.TabIndex = 10
		Me.lblTax.Text = "&T.V.A. Applicable :"
		'
		'chkDiscount
		'
		Me.chkDiscount.BackColor = System.Drawing.SystemColors.Control
		Me.chkDiscount.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkDiscount.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkDiscount.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkDiscount.Location = New System.Drawing.Point(244, 28)
		Me.chkDiscount.Name = "chkDiscount"
		Me.chkDiscount.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkDiscount.Size = New System.Drawing.Size(10, 14)
		Me.chkDiscount.TabIndex = 8
		Me.chkDiscount.Text = "Soumis à &remise"
		Me.chkDiscount.UseVisualStyleBackColor = False
		'
		'chkMultDiscount
		'
		Me.chkMultDiscount.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultDiscount.ImageIndex = 0
		Me.chkMultDiscount.Location = New System.Drawing.Point(222, 27)
		Me.chkMultDiscount.Name = "chkMultDiscount"
		Me.chkMultDiscount.RedGreenMode = True
		Me.chkMultDiscount.Size = New System.Drawing.Size(16, 16)
		Me.chkMultDiscount.TabIndex = 7
		Me.chkMultDiscount.Visible = False
		'
		'lblLabel
		'
		Me.lblLabel.AutoSize = True
		Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLabel.Location = New System.Drawing.Point(321, 18)
		Me.lblLabel.Name = "lblLabel"
		Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabel.Size = New System.Drawing.Size(53, 16)
		Me.lblLabel.TabIndex = 2
		Me.lblLabel.Text = "&Libellé :"
		'
		'lblMaxUnit
		'
		Me.lblMaxUnit.AutoSize = True
		Me.lblMaxUnit.BackColor = System.Drawing.SystemColors.Control
		Me.lblMaxUnit.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMaxUnit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMaxUnit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMaxUnit.Location = New System.Drawing.Point(15, 18)
		Me.lblMaxUnit.Name = "lblMaxUnit"
		Me.lblMaxUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMaxUnit.Size = New System.Drawing.Size(80, 16)
		Me.lblMaxUnit.TabIndex = 0
		Me.lblMaxUnit.Text = "Usage ma&x :"
		'
		'mskMaxUnit
		'
		Me.mskMaxUnit.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.mskMaxUnit.BorderStyle = CType(1, Short)
		Me.mskMaxUnit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskMaxUnit.FontBold = False
		Me.mskMaxUnit.FontSize = CType(10, Short)
		Me.mskMaxUnit.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.mskMaxUnit.GEnabled = True
		Me.mskMaxUnit.Location = New System.Drawing.Point(117, 15)
		Me.mskMaxUnit.Mask = "99"
		Me.mskMaxUnit.MaxLength = CType(3, Short)
		Me.mskMaxUnit.Name = "mskMaxUnit"
		Me.mskMaxUnit.PasswordChar = Nothing
		Me.mskMaxUnit.PromptInclude = False
		Me.mskMaxUnit.Size = New System.Drawing.Size(40, 23)
		Me.mskMaxUnit.TabIndex = 1
		Me.mskMaxUnit.UpperLower = True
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
		Me.mskLabel.Location = New System.Drawing.Point(428, 15)
		Me.mskLabel.Mask = Nothing
		Me.mskLabel.MaxLength = CType(64, Short)
		Me.mskLabel.Name = "mskLabel"
		Me.mskLabel.PasswordChar = Nothing
		Me.mskLabel.PromptInclude = False
		Me.mskLabel.Size = New System.Drawing.Size(629, 23)
		Me.mskLabel.TabIndex = 3
		Me.mskLabel.UpperLower = True
		'
		'cmdNamesManager
		'
		Me.cmdNamesManager.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
		Me.cmdNamesManager.BackColor = System.Drawing.SystemColors.Control
		Me.cmdNamesManager.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdNamesManager.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdNamesManager.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdNamesManager.Image = CType(resources.GetObject("cmdNamesManager.Image"), System.Drawing.Image)
		Me.cmdNamesManager.Location = New System.Drawing.Point(1063, 14)
		Me.cmdNamesManager.Name = "cmdNamesManager"
		Me.cmdNamesManager.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdNamesManager.Size = New System.Drawing.Size(25, 25)
		Me.cmdNamesManager.TabIndex = 4
		Me.cmdNamesManager.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdNamesManager.UseVisualStyleBackColor = True
		'
		'_SSTab1_TabPage1
		'
		Me._SSTab1_TabPage1.Controls.Add(Me.TableLayoutPanel2)
		Me._SSTab1_TabPage1.Controls.Add(Me.GComboDuplicatePrintingFormat)
		Me._SSTab1_TabPage1.Controls.Add(Me.lblDuplicatePrintingFormat)
		Me._SSTab1_TabPage1.Controls.Add(Me.chkMultDuplicatePrintingFormat)
		Me._SSTab1_TabPage1.Controls.Add(Me.chkDuplicate)
		Me._SSTab1_TabPage1.Controls.Add(Me.chkMultDuplicate)
		Me._SSTab1_TabPage1.Controls.Add(Me.chkMultPrintable)
		Me._SSTab1_TabPage1.Controls.Add(Me.chkPrintable)
		Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 29)
		Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
		Me._SSTab1_TabPage1.Size = New System.Drawing.Size(1095, 568)
		Me._SSTab1_TabPage1.TabIndex = 1
		Me._SSTab1_TabPage1.Text = "Impression de &vente"
		'
		'TableLayoutPanel2
		'
		Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
		Me.TableLayoutPanel2.ColumnCount = 3
		Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 46.0!))
		Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
		Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 54.0!))
		Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel5, 1, 1)
		Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel4, 1, 0)
		Me.TableLayoutPanel2.Controls.Add(Me.Panel1, 0, 0)
		Me.TableLayoutPanel2.Controls.Add(Me.Panel6, 2, 1)
		Me.TableLayoutPanel2.Controls.Add(Me.Panel4, 0, 1)
		Me.TableLayoutPanel2.Controls.Add(Me.Panel3, 2, 0)
		Me.TableLayoutPanel2.Location = New System.Drawing.Point(8, 73)
		Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
		Me.TableLayoutPanel2.RowCount = 2
		Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel2.Size = New System.Drawing.Size(1081, 492)
		Me.TableLayoutPanel2.TabIndex = 113
		'
		'TableLayoutPanel5
		'
		Me.TableLayoutPanel5.ColumnCount = 1
		Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel5.Controls.Add(Me.cmdDeletePrint, 0, 1)
		Me.TableLayoutPanel5.Controls.Add(Me.cmdAddPrint, 0, 0)
		Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel5.Location = New System.Drawing.Point(477, 249)
		Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
		Me.TableLayoutPanel5.RowCount = 2
		Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel5.Size = New System.Drawing.Size(44, 240)
		Me.TableLayoutPanel5.TabIndex = 114
		'
		'cmdDeletePrint
		'
		Me.cmdDeletePrint.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDeletePrint.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDeletePrint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDeletePrint.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDeletePrint.Location = New System.Drawing.Point(3, 123)
		Me.cmdDeletePrint.Name = "cmdDeletePrint"
		Me.cmdDeletePrint.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDeletePrint.Size = New System.Drawing.Size(37, 29)
		Me.cmdDeletePrint.TabIndex = 18
		Me.cmdDeletePrint.Text = "<"
		Me.cmdDeletePrint.UseVisualStyleBackColor = True
		'
		'cmdAddPrint
		'
		Me.cmdAddPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.cmdAddPrint.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAddPrint.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAddPrint.Enabled = False
		Me.cmdAddPrint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAddPrint.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAddPrint.Location = New System.Drawing.Point(3, 88)
		Me.cmdAddPrint.Name = "cmdAddPrint"
		Me.cmdAddPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAddPrint.Size = New System.Drawing.Size(37, 29)
		Me.cmdAddPrint.TabIndex = 17
		Me.cmdAddPrint.Text = ">"
		Me.cmdAddPrint.UseVisualStyleBackColor = True
		'
		'TableLayoutPanel4
		'
		Me.TableLayoutPanel4.ColumnCount = 1
		Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel4.Controls.Add(Me.cmdDelSupport, 0, 1)
		Me.TableLayoutPanel4.Controls.Add(Me.cmdAddSupport, 0, 0)
		Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel4.Location = New System.Drawing.Point(477, 3)
		Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
		Me.TableLayoutPanel4.RowCount = 2
		Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel4.Size = New System.Drawing.Size(44, 240)
		Me.TableLayoutPanel4.TabIndex = 114
		'
		'cmdDelSupport
		'
		Me.cmdDelSupport.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDelSupport.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDelSupport.Enabled = False
		Me.cmdDelSupport.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDelSupport.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDelSupport.Location = New System.Drawing.Point(3, 123)
		Me.cmdDelSupport.Name = "cmdDelSupport"
		Me.cmdDelSupport.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDelSupport.Size = New System.Drawing.Size(37, 29)
		Me.cmdDelSupport.TabIndex = 11
		Me.cmdDelSupport.Text = "<"
		Me.cmdDelSupport.UseVisualStyleBackColor = True
		'
		'cmdAddSupport
		'
		Me.cmdAddSupport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.cmdAddSupport.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAddSupport.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAddSupport.Enabled = False
		Me.cmdAddSupport.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAddSupport.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAddSupport.Location = New System.Drawing.Point(3, 88)
		Me.cmdAddSupport.Name = "cmdAddSupport"
		Me.cmdAddSupport.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAddSupport.Size = New System.Drawing.Size(37, 29)
		Me.cmdAddSupport.TabIndex = 10
		Me.cmdAddSupport.Text = ">"
		Me.cmdAddSupport.UseVisualStyleBackColor = True
		'
		'Panel1
		'
		Me.Panel1.Controls.Add(Me.lstSupportAll)
		Me.Panel1.Controls.Add(Me.lblSupportAll)
		Me.Panel1.Controls.Add(Me.chkMultSupport)
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel1.Location = New System.Drawing.Point(3, 3)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(468, 240)
		Me.Panel1.TabIndex = 107
		'
		'lstSupportAll
		'
		Me.lstSupportAll.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lstSupportAll.BackColor = System.Drawing.SystemColors.Window
		Me.lstSupportAll.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstSupportAll.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstSupportAll.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstSupportAll.HorizontalScrollbar = True
		Me.lstSupportAll.IntegralHeight = False
		Me.lstSupportAll.ItemHeight = 16
		Me.lstSupportAll.Location = New System.Drawing.Point(3, 26)
		Me.lstSupportAll.Name = "lstSupportAll"
		Me.lstSupportAll.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstSupportAll.Size = New System.Drawing.Size(461, 212)
		Me.lstSupportAll.TabIndex = 9
		'
		'lblSupportAll
		'
		Me.lblSupportAll.AutoSize = True
		Me.lblSupportAll.BackColor = System.Drawing.SystemColors.Control
		Me.lblSupportAll.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSupportAll.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSupportAll.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSupportAll.Location = New System.Drawing.Point(24, 3)
		Me.lblSupportAll.Name = "lblSupportAll"
		Me.lblSupportAll.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSupportAll.Size = New System.Drawing.Size(80, 16)
		Me.lblSupportAll.TabIndex = 8
		Me.lblSupportAll.Text = "lblSupportAll"
		'
		'chkMultSupport
		'
		Me.chkMultSupport.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultSupport.ImageIndex = 0
		Me.chkMultSupport.Location = New System.Drawing.Point(3, 3)
		Me.chkMultSupport.Name = "chkMultSupport"
		Me.chkMultSupport.RedGreenMode = True
		Me.chkMultSupport.Size = New System.Drawing.Size(16, 16)
		Me.chkMultSupport.TabIndex = 7
		Me.chkMultSupport.Visible = False
		'
		'Panel6
		'
		Me.Panel6.Controls.Add(Me.ListPrint)
		Me.Panel6.Controls.Add(Me.lblPrintingFormatTicket)
		Me.Panel6.Controls.Add(Me.picFormat)
		Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel6.Location = New System.Drawing.Point(527, 249)
		Me.Panel6.Name = "Panel6"
		Me.Panel6.Size = New System.Drawing.Size(551, 240)
		Me.Panel6.TabIndex = 112
		'
		'ListPrint
		'
		Me.ListPrint.AllowColMove = False
		Me.ListPrint.AllowColSelect = False
		Me.ListPrint.AllowSort = False
		Me.ListPrint.AllowUpdate = False
		Me.ListPrint.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ListPrint.CaptionHeight = 17
		Me.ListPrint.ExtendRightColumn = True
		Me.ListPrint.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ListPrint.GroupByCaption = "Drag a column header here to group by that column"
		Me.ListPrint.Images.Add(CType(resources.GetObject("ListPrint.Images"), System.Drawing.Image))
		Me.ListPrint.Location = New System.Drawing.Point(3, 26)
		Me.ListPrint.Name = "ListPrint"
		Me.ListPrint.PreviewInfo.Location = New System.Drawing.Point(0, 0)
		Me.ListPrint.PreviewInfo.Size = New System.Drawing.Size(0, 0)
		Me.ListPrint.PreviewInfo.ZoomFactor = 75.0R
		Me.ListPrint.PrintInfo.PageSettings = CType(resources.GetObject("ListPrint.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
		Me.ListPrint.RowHeight = 15
		Me.ListPrint.Size = New System.Drawing.Size(544, 212)
		Me.ListPrint.TabIndex = 20
		Me.ListPrint.Text = "C1TrueDBGrid1"
		Me.ListPrint.PropBag = resources.GetString("ListPrint.PropBag")
		'
		'lblPrintingFormatTicket
		'
		Me.lblPrintingFormatTicket.AutoSize = True
		Me.lblPrintingFormatTicket.BackColor = System.Drawing.SystemColors.Control
		Me.lblPrintingFormatTicket.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPrintingFormatTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPrintingFormatTicket.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPrintingFormatTicket.Location = New System.Drawing.Point(24, 3)
		Me.lblPrintingFormatTicket.Name = "lblPrintingFormatTicket"
		Me.lblPrintingFormatTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPrintingFormatTicket.Size = New System.Drawing.Size(207, 16)
		Me.lblPrintingFormatTicket.TabIndex = 19
		Me.lblPrintingFormatTicket.Text = "F&ormats d'impression du titre :"
		'
		'picFormat
		'
		Me.picFormat.BackColor = System.Drawing.SystemColors.Control
		Me.picFormat.Cursor = System.Windows.Forms.Cursors.Default
		Me.picFormat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picFormat.ForeColor = System.Drawing.SystemColors.ControlText
		Me.picFormat.Image = CType(resources.GetObject("picFormat.Image"), System.Drawing.Image)
		Me.picFormat.Location = New System.Drawing.Point(3, 3)
		Me.picFormat.Name = "picFormat"
		Me.picFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picFormat.Size = New System.Drawing.Size(16, 16)
		Me.picFormat.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.picFormat.TabIndex = 105
		Me.picFormat.TabStop = False
		Me.picFormat.Visible = False
		'
		'Panel4
		'
		Me.Panel4.Controls.Add(Me.lstPrint)
		Me.Panel4.Controls.Add(Me.lblPrintingFormat)
		Me.Panel4.Controls.Add(Me.chkMultPrint)
		Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel4.Location = New System.Drawing.Point(3, 249)
		Me.Panel4.Name = "Panel4"
		Me.Panel4.Size = New System.Drawing.Size(468, 240)
		Me.Panel4.TabIndex = 110
		'
		'lstPrint
		'
		Me.lstPrint.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lstPrint.BackColor = System.Drawing.SystemColors.Window
		Me.lstPrint.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstPrint.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstPrint.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstPrint.HorizontalScrollbar = True
		Me.lstPrint.IntegralHeight = False
		Me.lstPrint.ItemHeight = 16
		Me.lstPrint.Location = New System.Drawing.Point(3, 26)
		Me.lstPrint.Name = "lstPrint"
		Me.lstPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstPrint.Size = New System.Drawing.Size(461, 212)
		Me.lstPrint.TabIndex = 16
		'
		'lblPrintingFormat
		'
		Me.lblPrintingFormat.AutoSize = True
		Me.lblPrintingFormat.BackColor = System.Drawing.SystemColors.Control
		Me.lblPrintingFormat.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPrintingFormat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPrintingFormat.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPrintingFormat.Location = New System.Drawing.Point(24, 3)
		Me.lblPrintingFormat.Name = "lblPrintingFormat"
		Me.lblPrintingFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPrintingFormat.Size = New System.Drawing.Size(140, 16)
		Me.lblPrintingFormat.TabIndex = 15
		Me.lblPrintingFormat.Text = "For&mats d'impression :"
		'
		'chkMultPrint
		'
		Me.chkMultPrint.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultPrint.ImageIndex = 0
		Me.chkMultPrint.Location = New System.Drawing.Point(3, 3)
		Me.chkMultPrint.Name = "chkMultPrint"
		Me.chkMultPrint.RedGreenMode = True
		Me.chkMultPrint.Size = New System.Drawing.Size(16, 16)
		Me.chkMultPrint.TabIndex = 14
		Me.chkMultPrint.Visible = False
		'
		'Panel3
		'
		Me.Panel3.Controls.Add(Me.lstSupportIn)
		Me.Panel3.Controls.Add(Me.lblSupportIn)
		Me.Panel3.Controls.Add(Me.picSupport)
		Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel3.Location = New System.Drawing.Point(527, 3)
		Me.Panel3.Name = "Panel3"
		Me.Panel3.Size = New System.Drawing.Size(551, 240)
		Me.Panel3.TabIndex = 109
		'
		'lstSupportIn
		'
		Me.lstSupportIn.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lstSupportIn.BackColor = System.Drawing.SystemColors.Window
		Me.lstSupportIn.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstSupportIn.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstSupportIn.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstSupportIn.HorizontalScrollbar = True
		Me.lstSupportIn.IntegralHeight = False
		Me.lstSupportIn.Location = New System.Drawing.Point(3, 26)
		Me.lstSupportIn.Name = "lstSupportIn"
		Me.lstSupportIn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstSupportIn.Size = New System.Drawing.Size(544, 212)
		Me.lstSupportIn.Sorted = True
		Me.lstSupportIn.TabIndex = 13
		'
		'lblSupportIn
		'
		Me.lblSupportIn.AutoSize = True
		Me.lblSupportIn.BackColor = System.Drawing.SystemColors.Control
		Me.lblSupportIn.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSupportIn.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSupportIn.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSupportIn.Location = New System.Drawing.Point(24, 3)
		Me.lblSupportIn.Name = "lblSupportIn"
		Me.lblSupportIn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSupportIn.Size = New System.Drawing.Size(87, 16)
		Me.lblSupportIn.TabIndex = 12
		Me.lblSupportIn.Text = "lblSupportIn"
		'
		'picSupport
		'
		Me.picSupport.BackColor = System.Drawing.SystemColors.Control
		Me.picSupport.Cursor = System.Windows.Forms.Cursors.Default
		Me.picSupport.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picSupport.ForeColor = System.Drawing.SystemColors.ControlText
		Me.picSupport.Image = CType(resources.GetObject("picSupport.Image"), System.Drawing.Image)
		Me.picSupport.Location = New System.Drawing.Point(3, 3)
		Me.picSupport.Name = "picSupport"
		Me.picSupport.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picSupport.Size = New System.Drawing.Size(16, 16)
		Me.picSupport.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.picSupport.TabIndex = 106
		Me.picSupport.TabStop = False
		'
		'GComboDuplicatePrintingFormat
		'
		Me.GComboDuplicatePrintingFormat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GComboDuplicatePrintingFormat.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.GComboDuplicatePrintingFormat.FontSize = CType(10, Short)
		Me.GComboDuplicatePrintingFormat.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.GComboDuplicatePrintingFormat.GEnabled = True
		Me.GComboDuplicatePrintingFormat.Location = New System.Drawing.Point(265, 46)
		Me.GComboDuplicatePrintingFormat.Mask = "AAAAA"
		Me.GComboDuplicatePrintingFormat.MaxLength = CType(0, Short)
		Me.GComboDuplicatePrintingFormat.Name = "GComboDuplicatePrintingFormat"
		Me.GComboDuplicatePrintingFormat.SelectedIndex = -1
		Me.GComboDuplicatePrintingFormat.SelectedItem = Nothing
		Me.GComboDuplicatePrintingFormat.Size = New System.Drawing.Size(817, 24)
		Me.GComboDuplicatePrintingFormat.TabIndex = 6
		Me.GComboDuplicatePrintingFormat.Tabul = True
		Me.GComboDuplicatePrintingFormat.TextProportion = 0.13
		Me.GComboDuplicatePrintingFormat.UpperLower = False
		Me.GComboDuplicatePrintingFormat.VisibleText = True
		'
		'lblDuplicatePrintingFormat
		'
		Me.lblDuplicatePrintingFormat.BackColor = System.Drawing.SystemColors.Control
		Me.lblDuplicatePrintingFormat.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDuplicatePrintingFormat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDuplicatePrintingFormat.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDuplicatePrintingFormat.Location = New System.Drawing.Point(36, 47)
		Me.lblDuplicatePrintingFormat.Name = "lblDuplicatePrintingFormat"
		Me.lblDuplicatePrintingFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDuplicatePrintingFormat.Size = New System.Drawing.Size(223, 23)
		Me.lblDuplicatePrintingFormat.TabIndex = 5
		Me.lblDuplicatePrintingFormat.Text = "Duplicate printing format :"
		'
		'chkMultDuplicatePrintingFormat
		'
		Me.chkMultDuplicatePrintingFormat.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultDuplicatePrintingFormat.ImageIndex = 0
		Me.chkMultDuplicatePrintingFormat.Location = New System.Drawing.Point(14, 50)
		Me.chkMultDuplicatePrintingFormat.Name = "chkMultDuplicatePrintingFormat"
		Me.chkMultDuplicatePrintingFormat.RedGreenMode = True
		Me.chkMultDuplicatePrintingFormat.Size = New System.Drawing.Size(16, 16)
		Me.chkMultDuplicatePrintingFormat.TabIndex = 4
		Me.chkMultDuplicatePrintingFormat.Visible = False
		'
		'chkDuplicate
		'
		Me.chkDuplicate.BackColor = System.Drawing.SystemColors.Control
		Me.chkDuplicate.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkDuplicate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkDuplicate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkDuplicate.Location = New System.Drawing.Point(38, 24)
		Me.chkDuplicate.Name = "chkDuplicate"
		Me.chkDuplicate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkDuplicate.Size = New System.Drawing.Size(221, 24)
		Me.chkDuplicate.TabIndex = 3
		Me.chkDuplicate.Text = "&Duplicata"
		Me.chkDuplicate.UseVisualStyleBackColor = False
		'
		'chkMultDuplicate
		'
		Me.chkMultDuplicate.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultDuplicate.ImageIndex = 0
		Me.chkMultDuplicate.Location = New System.Drawing.Point(14, 28)
		Me.chkMultDuplicate.Name = "chkMultDuplicate"
		Me.chkMultDuplicate.RedGreenMode = True
		Me.chkMultDuplicate.Size = New System.Drawing.Size(16, 16)
		Me.chkMultDuplicate.TabIndex = 2
		Me.chkMultDuplicate.Visible = False
		'
		'chkMultPrintable
		'
		Me.chkMultPrintable.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultPrintable.ImageIndex = 0
		Me.chkMultPrintable.Location = New System.Drawing.Point(14, 5)
		Me.chkMultPrintable.Name = "chkMultPrintable"
		Me.chkMultPrintable.RedGreenMode = True
		Me.chkMultPrintable.Size = New System.Drawing.Size(16, 16)
		Me.chkMultPrintable.TabIndex = 0
		Me.chkMultPrintable.Visible = False
		'
		'chkPrintable
		'
		Me.chkPrintable.BackColor = System.Drawing.SystemColors.Control
		Me.chkPrintable.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkPrintable.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkPrintable.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkPrintable.Location = New System.Drawing.Point(38, 1)
		Me.chkPrintable.Name = "chkPrintable"
		Me.chkPrintable.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkPrintable.Size = New System.Drawing.Size(221, 24)
		Me.chkPrintable.TabIndex = 1
		Me.chkPrintable.Text = "&Editable"
		Me.chkPrintable.UseVisualStyleBackColor = False
		'
		'_SSTab1_TabPage2
		'
		Me._SSTab1_TabPage2.Controls.Add(Me.TableLayoutPanel3)
		Me._SSTab1_TabPage2.Controls.Add(Me.chkRetraining)
		Me._SSTab1_TabPage2.Controls.Add(Me.chkMultRetraining)
		Me._SSTab1_TabPage2.Controls.Add(Me.chkMultCDuplicate)
		Me._SSTab1_TabPage2.Controls.Add(Me.chkCDuplicate)
		Me._SSTab1_TabPage2.Location = New System.Drawing.Point(4, 29)
		Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
		Me._SSTab1_TabPage2.Size = New System.Drawing.Size(1095, 568)
		Me._SSTab1_TabPage2.TabIndex = 2
		Me._SSTab1_TabPage2.Text = "Impression &d'annulation"
		'
		'TableLayoutPanel3
		'
		Me.TableLayoutPanel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
		Me.TableLayoutPanel3.ColumnCount = 3
		Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 46.0!))
		Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
		Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 54.0!))
		Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel7, 1, 1)
		Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel6, 1, 0)
		Me.TableLayoutPanel3.Controls.Add(Me.Panel7, 0, 0)
		Me.TableLayoutPanel3.Controls.Add(Me.Panel10, 2, 1)
		Me.TableLayoutPanel3.Controls.Add(Me.Panel11, 0, 1)
		Me.TableLayoutPanel3.Controls.Add(Me.Panel9, 2, 0)
		Me.TableLayoutPanel3.Location = New System.Drawing.Point(8, 73)
		Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
		Me.TableLayoutPanel3.RowCount = 2
		Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel3.Size = New System.Drawing.Size(1080, 493)
		Me.TableLayoutPanel3.TabIndex = 110
		'
		'TableLayoutPanel7
		'
		Me.TableLayoutPanel7.ColumnCount = 1
		Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel7.Controls.Add(Me.CmdDeleteCPrint, 0, 1)
		Me.TableLayoutPanel7.Controls.Add(Me.cmdAddCPrint, 0, 0)
		Me.TableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel7.Location = New System.Drawing.Point(476, 249)
		Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
		Me.TableLayoutPanel7.RowCount = 2
		Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel7.Size = New System.Drawing.Size(44, 241)
		Me.TableLayoutPanel7.TabIndex = 111
		'
		'CmdDeleteCPrint
		'
		Me.CmdDeleteCPrint.BackColor = System.Drawing.SystemColors.Control
		Me.CmdDeleteCPrint.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdDeleteCPrint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdDeleteCPrint.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdDeleteCPrint.Location = New System.Drawing.Point(3, 123)
		Me.CmdDeleteCPrint.Name = "CmdDeleteCPrint"
		Me.CmdDeleteCPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdDeleteCPrint.Size = New System.Drawing.Size(37, 29)
		Me.CmdDeleteCPrint.TabIndex = 17
		Me.CmdDeleteCPrint.Text = "<"
		Me.CmdDeleteCPrint.UseVisualStyleBackColor = True
		'
		'cmdAddCPrint
		'
		Me.cmdAddCPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.cmdAddCPrint.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAddCPrint.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAddCPrint.Enabled = False
		Me.cmdAddCPrint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAddCPrint.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAddCPrint.Location = New System.Drawing.Point(3, 88)
		Me.cmdAddCPrint.Name = "cmdAddCPrint"
		Me.cmdAddCPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAddCPrint.Size = New System.Drawing.Size(37, 29)
		Me.cmdAddCPrint.TabIndex = 16
		Me.cmdAddCPrint.Text = ">"
		Me.cmdAddCPrint.UseVisualStyleBackColor = True
		'
		'TableLayoutPanel6
		'
		Me.TableLayoutPanel6.ColumnCount = 1
		Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel6.Controls.Add(Me.cmdDelCSupport, 0, 1)
		Me.TableLayoutPanel6.Controls.Add(Me.cmdAddCSupport, 0, 0)
		Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel6.Location = New System.Drawing.Point(476, 3)
		Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
		Me.TableLayoutPanel6.RowCount = 2
		Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel6.Size = New System.Drawing.Size(44, 240)
		Me.TableLayoutPanel6.TabIndex = 111
		'
		'cmdDelCSupport
		'
		Me.cmdDelCSupport.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDelCSupport.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDelCSupport.Enabled = False
		Me.cmdDelCSupport.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDelCSupport.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDelCSupport.Location = New System.Drawing.Point(3, 123)
		Me.cmdDelCSupport.Name = "cmdDelCSupport"
		Me.cmdDelCSupport.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDelCSupport.Size = New System.Drawing.Size(37, 29)
		Me.cmdDelCSupport.TabIndex = 10
		Me.cmdDelCSupport.Text = "<"
		Me.cmdDelCSupport.UseVisualStyleBackColor = True
		'
		'cmdAddCSupport
		'
		Me.cmdAddCSupport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.cmdAddCSupport.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAddCSupport.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAddCSupport.Enabled = False
		Me.cmdAddCSupport.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAddCSupport.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAddCSupport.Location = New System.Drawing.Point(3, 88)
		Me.cmdAddCSupport.Name = "cmdAddCSupport"
		Me.cmdAddCSupport.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAddCSupport.Size = New System.Drawing.Size(37, 29)
		Me.cmdAddCSupport.TabIndex = 9
		Me.cmdAddCSupport.Text = ">"
		Me.cmdAddCSupport.UseVisualStyleBackColor = True
		'
		'Panel7
		'
		Me.Panel7.Controls.Add(Me.lstCSupportAll)
		Me.Panel7.Controls.Add(Me.lblCSupportAll)
		Me.Panel7.Controls.Add(Me.chkMultCSupport)
		Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel7.Location = New System.Drawing.Point(3, 3)
		Me.Panel7.Name = "Panel7"
		Me.Panel7.Size = New System.Drawing.Size(467, 240)
		Me.Panel7.TabIndex = 105
		'
		'lstCSupportAll
		'
		Me.lstCSupportAll.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lstCSupportAll.BackColor = System.Drawing.SystemColors.Window
		Me.lstCSupportAll.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstCSupportAll.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstCSupportAll.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstCSupportAll.IntegralHeight = False
		Me.lstCSupportAll.ItemHeight = 16
		Me.lstCSupportAll.Location = New System.Drawing.Point(3, 26)
		Me.lstCSupportAll.Name = "lstCSupportAll"
		Me.lstCSupportAll.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstCSupportAll.Size = New System.Drawing.Size(460, 212)
		Me.lstCSupportAll.Sorted = True
		Me.lstCSupportAll.TabIndex = 8
		'
		'lblCSupportAll
		'
		Me.lblCSupportAll.AutoSize = True
		Me.lblCSupportAll.BackColor = System.Drawing.SystemColors.Control
		Me.lblCSupportAll.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCSupportAll.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCSupportAll.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCSupportAll.Location = New System.Drawing.Point(24, 3)
		Me.lblCSupportAll.Name = "lblCSupportAll"
		Me.lblCSupportAll.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCSupportAll.Size = New System.Drawing.Size(80, 16)
		Me.lblCSupportAll.TabIndex = 7
		Me.lblCSupportAll.Text = "lblSupportAll"
		'
		'chkMultCSupport
		'
		Me.chkMultCSupport.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultCSupport.ImageIndex = 0
		Me.chkMultCSupport.Location = New System.Drawing.Point(3, 3)
		Me.chkMultCSupport.Name = "chkMultCSupport"
		Me.chkMultCSupport.RedGreenMode = True
		Me.chkMultCSupport.Size = New System.Drawing.Size(16, 16)
		Me.chkMultCSupport.TabIndex = 6
		Me.chkMultCSupport.Visible = False
		'
		'Panel10
		'
		Me.Panel10.Controls.Add(Me.ListCPrint)
		Me.Panel10.Controls.Add(Me.lblCPrintingFormatTicket)
		Me.Panel10.Controls.Add(Me.picCFormat)
		Me.Panel10.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel10.Location = New System.Drawing.Point(526, 249)
		Me.Panel10.Name = "Panel10"
		Me.Panel10.Size = New System.Drawing.Size(551, 241)
		Me.Panel10.TabIndex = 108
		'
		'ListCPrint
		'
		Me.ListCPrint.AllowColMove = False
		Me.ListCPrint.AllowColSelect = False
		Me.ListCPrint.AllowSort = False
		Me.ListCPrint.AllowUpdate = False
		Me.ListCPrint.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ListCPrint.CaptionHeight = 17
		Me.ListCPrint.ExtendRightColumn = True
		Me.ListCPrint.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ListCPrint.GroupByCaption = "Drag a column header here to group by that column"
		Me.ListCPrint.Images.Add(CType(resources.GetObject("ListCPrint.Images"), System.Drawing.Image))
		Me.ListCPrint.Location = New System.Drawing.Point(3, 26)
		Me.ListCPrint.Name = "ListCPrint"
		Me.ListCPrint.PreviewInfo.Location = New System.Drawing.Point(0, 0)
		Me.ListCPrint.PreviewInfo.Size = New System.Drawing.Size(0, 0)
		Me.ListCPrint.PreviewInfo.ZoomFactor = 75.0R
		Me.ListCPrint.PrintInfo.PageSettings = CType(resources.GetObject("ListCPrint.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
		Me.ListCPrint.RowHeight = 15
		Me.ListCPrint.Size = New System.Drawing.Size(545, 212)
		Me.ListCPrint.TabIndex = 19
		Me.ListCPrint.Text = "C1TrueDBGrid1"
		Me.ListCPrint.PropBag = resources.GetString("ListCPrint.PropBag")
		'
		'lblCPrintingFormatTicket
		'
		Me.lblCPrintingFormatTicket.AutoSize = True
		Me.lblCPrintingFormatTicket.BackColor = System.Drawing.SystemColors.Control
		Me.lblCPrintingFormatTicket.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCPrintingFormatTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCPrintingFormatTicket.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCPrintingFormatTicket.Location = New System.Drawing.Point(24, 3)
		Me.lblCPrintingFormatTicket.Name = "lblCPrintingFormatTicket"
		Me.lblCPrintingFormatTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCPrintingFormatTicket.Size = New System.Drawing.Size(207, 16)
		Me.lblCPrintingFormatTicket.TabIndex = 18
		Me.lblCPrintingFormatTicket.Text = "F&ormats d'impression du titre :"
		'
		'picCFormat
		'
		Me.picCFormat.BackColor = System.Drawing.SystemColors.Control
		Me.picCFormat.Cursor = System.Windows.Forms.Cursors.Default
		Me.picCFormat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picCFormat.ForeColor = System.Drawing.SystemColors.ControlText
		Me.picCFormat.Image = CType(resources.GetObject("picCFormat.Image"), System.Drawing.Image)
		Me.picCFormat.Location = New System.Drawing.Point(3, 3)
		Me.picCFormat.Name = "picCFormat"
		Me.picCFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picCFormat.Size = New System.Drawing.Size(16, 16)
		Me.picCFormat.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.picCFormat.TabIndex = 104
		Me.picCFormat.TabStop = False
		Me.picCFormat.Visible = False
		'
		'Panel11
		'
		Me.Panel11.Controls.Add(Me.lstCPrint)
		Me.Panel11.Controls.Add(Me.lblCPrintingFormat)
		Me.Panel11.Controls.Add(Me.chkMultCPrint)
		Me.Panel11.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel11.Location = New System.Drawing.Point(3, 249)
		Me.Panel11.Name = "Panel11"
		Me.Panel11.Size = New System.Drawing.Size(467, 241)
		Me.Panel11.TabIndex = 109
		'
		'lstCPrint
		'
		Me.lstCPrint.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lstCPrint.BackColor = System.Drawing.SystemColors.Window
		Me.lstCPrint.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstCPrint.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstCPrint.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstCPrint.IntegralHeight = False
		Me.lstCPrint.ItemHeight = 16
		Me.lstCPrint.Location = New System.Drawing.Point(3, 26)
		Me.lstCPrint.Name = "lstCPrint"
		Me.lstCPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstCPrint.Size = New System.Drawing.Size(460, 212)
		Me.lstCPrint.TabIndex = 15
		'
		'lblCPrintingFormat
		'
		Me.lblCPrintingFormat.AutoSize = True
		Me.lblCPrintingFormat.BackColor = System.Drawing.SystemColors.Control
		Me.lblCPrintingFormat.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCPrintingFormat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCPrintingFormat.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCPrintingFormat.Location = New System.Drawing.Point(24, 3)
		Me.lblCPrintingFormat.Name = "lblCPrintingFormat"
		Me.lblCPrintingFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCPrintingFormat.Size = New System.Drawing.Size(140, 16)
		Me.lblCPrintingFormat.TabIndex = 14
		Me.lblCPrintingFormat.Text = "For&mats d'impression :"
		'
		'chkMultCPrint
		'
		Me.chkMultCPrint.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultCPrint.ImageIndex = 0
		Me.chkMultCPrint.Location = New System.Drawing.Point(3, 3)
		Me.chkMultCPrint.Name = "chkMultCPrint"
		Me.chkMultCPrint.RedGreenMode = True
		Me.chkMultCPrint.Size = New System.Drawing.Size(16, 16)
		Me.chkMultCPrint.TabIndex = 13
		Me.chkMultCPrint.Visible = False
		'
		'Panel9
		'
		Me.Panel9.Controls.Add(Me.lstCSupportIn)
		Me.Panel9.Controls.Add(Me.lblCSupportIn)
		Me.Panel9.Controls.Add(Me.picCSupport)
		Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel9.Location = New System.Drawing.Point(526, 3)
		Me.Panel9.Name = "Panel9"
		Me.Panel9.Size = New System.Drawing.Size(551, 240)
		Me.Panel9.TabIndex = 107
		'
		'lstCSupportIn
		'
		Me.lstCSupportIn.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lstCSupportIn.BackColor = System.Drawing.SystemColors.Window
		Me.lstCSupportIn.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstCSupportIn.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstCSupportIn.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstCSupportIn.IntegralHeight = False
		Me.lstCSupportIn.Items.AddRange(New Object() {"lstCSupportIn"})
		Me.lstCSupportIn.Location = New System.Drawing.Point(3, 26)
		Me.lstCSupportIn.Name = "lstCSupportIn"
		Me.lstCSupportIn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstCSupportIn.Size = New System.Drawing.Size(545, 212)
		Me.lstCSupportIn.Sorted = True
		Me.lstCSupportIn.TabIndex = 12
		'
		'lblCSupportIn
		'
		Me.lblCSupportIn.AutoSize = True
		Me.lblCSupportIn.BackColor = System.Drawing.SystemColors.Control
		Me.lblCSupportIn.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCSupportIn.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCSupportIn.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCSupportIn.Location = New System.Drawing.Point(24, 3)
		Me.lblCSupportIn.Name = "lblCSupportIn"
		Me.lblCSupportIn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCSupportIn.Size = New System.Drawing.Size(87, 16)
		Me.lblCSupportIn.TabIndex = 11
		Me.lblCSupportIn.Text = "lblSupportIn"
		'
		'picCSupport
		'
		Me.picCSupport.BackColor = System.Drawing.SystemColors.Control
		Me.picCSupport.Cursor = System.Windows.Forms.Cursors.Default
		Me.picCSupport.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picCSupport.ForeColor = System.Drawing.SystemColors.ControlText
		Me.picCSupport.Image = CType(resources.GetObject("picCSupport.Image"), System.Drawing.Image)
		Me.picCSupport.Location = New System.Drawing.Point(3, 3)
		Me.picCSupport.Name = "picCSupport"
		Me.picCSupport.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picCSupport.Size = New System.Drawing.Size(16, 16)
		Me.picCSupport.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.picCSupport.TabIndex = 103
		Me.picCSupport.TabStop = False
		Me.picCSupport.Visible = False
		'
		'chkRetraining
		'
		Me.chkRetraining.BackColor = System.Drawing.SystemColors.Control
		Me.chkRetraining.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkRetraining.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkRetraining.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkRetraining.Location = New System.Drawing.Point(36, 11)
		Me.chkRetraining.Name = "chkRetraining"
		Me.chkRetraining.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkRetraining.Size = New System.Drawing.Size(194, 24)
		Me.chkRetraining.TabIndex = 1
		Me.chkRetraining.Text = "&Recyclable"
		Me.chkRetraining.UseVisualStyleBackColor = False
		'
		'chkMultRetraining
		'
		Me.chkMultRetraining.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultRetraining.ImageIndex = 0
		Me.chkMultRetraining.Location = New System.Drawing.Point(14, 15)
		Me.chkMultRetraining.Name = "chkMultRetraining"
		Me.chkMultRetraining.RedGreenMode = True
		Me.chkMultRetraining.Size = New System.Drawing.Size(16, 16)
		Me.chkMultRetraining.TabIndex = 0
		Me.chkMultRetraining.Visible = False
		'
		'chkMultCDuplicate
		'
		Me.chkMultCDuplicate.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultCDuplicate.ImageIndex = 0
		Me.chkMultCDuplicate.Location = New System.Drawing.Point(14, 41)
		Me.chkMultCDuplicate.Name = "chkMultCDuplicate"
		Me.chkMultCDuplicate.RedGreenMode = True
		Me.chkMultCDuplicate.Size = New System.Drawing.Size(16, 16)
		Me.chkMultCDuplicate.TabIndex = 4
		Me.chkMultCDuplicate.Visible = False
		'
		'chkCDuplicate
		'
		Me.chkCDuplicate.BackColor = System.Drawing.SystemColors.Control
		Me.chkCDuplicate.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCDuplicate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkCDuplicate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkCDuplicate.Location = New System.Drawing.Point(36, 37)
		Me.chkCDuplicate.Name = "chkCDuplicate"
		Me.chkCDuplicate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCDuplicate.Size = New System.Drawing.Size(194, 24)
		Me.chkCDuplicate.TabIndex = 5
		Me.chkCDuplicate.Text = "&Duplicata"
		Me.chkCDuplicate.UseVisualStyleBackColor = False
		'
		'_SSTab1_TabPage3
		'
		Me._SSTab1_TabPage3.Controls.Add(Me.TableLayoutPanel8)
		Me._SSTab1_TabPage3.Location = New System.Drawing.Point(4, 29)
		Me._SSTab1_TabPage3.Name = "_SSTab1_TabPage3"
		Me._SSTab1_TabPage3.Size = New System.Drawing.Size(1095, 568)
		Me._SSTab1_TabPage3.TabIndex = 3
		Me._SSTab1_TabPage3.Text = "Titre&s liés"
		'
		'TableLayoutPanel8
		'
		Me.TableLayoutPanel8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
		Me.TableLayoutPanel8.ColumnCount = 2
		Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 111.0!))
		Me.TableLayoutPanel8.Controls.Add(Me.Panel5, 0, 1)
		Me.TableLayoutPanel8.Controls.Add(Me.Panel2, 0, 0)
		Me.TableLayoutPanel8.Controls.Add(Me.TableLayoutPanel9, 1, 0)
		Me.TableLayoutPanel8.Location = New System.Drawing.Point(3, 3)
		Me.TableLayoutPanel8.Name = "TableLayoutPanel8"
		Me.TableLayoutPanel8.RowCount = 2
		Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 58.57988!))
		Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 41.42012!))
		Me.TableLayoutPanel8.Size = New System.Drawing.Size(1089, 562)
		Me.TableLayoutPanel8.TabIndex = 117
		'
		'Panel5
		'
		Me.TableLayoutPanel8.SetColumnSpan(Me.Panel5, 2)
		Me.Panel5.Controls.Add(Me.TDBGridLinkTicket)
		Me.Panel5.Controls.Add(Me.lblTicketLink)
		Me.Panel5.Controls.Add(Me.picLinkTicket)
		Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel5.Location = New System.Drawing.Point(3, 332)
		Me.Panel5.Name = "Panel5"
		Me.Panel5.Size = New System.Drawing.Size(1083, 227)
		Me.Panel5.TabIndex = 120
		'
		'TDBGridLinkTicket
		'
		Me.TDBGridLinkTicket.AllowRowSelect = False
		Me.TDBGridLinkTicket.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
		Me.TDBGridLinkTicket.AllowSort = False
		Me.TDBGridLinkTicket.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TDBGridLinkTicket.CaptionHeight = 17
		Me.TDBGridLinkTicket.GroupByCaption = "Drag a column header here to group by that column"
		Me.TDBGridLinkTicket.Images.Add(CType(resources.GetObject("TDBGridLinkTicket.Images"), System.Drawing.Image))
		Me.TDBGridLinkTicket.Location = New System.Drawing.Point(4, 29)
		Me.TDBGridLinkTicket.Name = "TDBGridLinkTicket"
		Me.TDBGridLinkTicket.PreviewInfo.Location = New System.Drawing.Point(0, 0)
		Me.TDBGridLinkTicket.PreviewInfo.Size = New System.Drawing.Size(0, 0)
		Me.TDBGridLinkTicket.PreviewInfo.ZoomFactor = 75.0R
		Me.TDBGridLinkTicket.PrintInfo.PageSettings = CType(resources.GetObject("TDBGridLinkTicket.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
		Me.TDBGridLinkTicket.RowHeight = 15
		Me.TDBGridLinkTicket.Size = New System.Drawing.Size(1076, 193)
		Me.TDBGridLinkTicket.TabIndex = 116
		Me.TDBGridLinkTicket.Text = "C1TrueDBGrid1"
		Me.TDBGridLinkTicket.PropBag = resources.GetString("TDBGridLinkTicket.PropBag")
		'
		'lblTicketLink
		'
		Me.lblTicketLink.AutoSize = True
		Me.lblTicketLink.BackColor = System.Drawing.SystemColors.Control
		Me.lblTicketLink.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTicketLink.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTicketLink.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTicketLink.Location = New System.Drawing.Point(28, 7)
		Me.lblTicketLink.Name = "lblTicketLink"
		Me.lblTicketLink.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTicketLink.Size = New System.Drawing.Size(79, 16)
		Me.lblTicketLink.TabIndex = 7
		Me.lblTicketLink.Text = "Titres &liés :"
		'
		'picLinkTicket
		'
		Me.picLinkTicket.BackColor = System.Drawing.SystemColors.Control
		Me.picLinkTicket.Cursor = System.Windows.Forms.Cursors.Default
		Me.picLinkTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picLinkTicket.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picLinkTicket.Image = CType(resources.GetObject("picLinkTicket.Image"), System.Drawing.Image)
		Me.picLinkTicket.Location = New System.Drawing.Point(4, 7)
		Me.picLinkTicket.Name = "picLinkTicket"
		Me.picLinkTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picLinkTicket.Size = New System.Drawing.Size(16, 16)
		Me.picLinkTicket.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.picLinkTicket.TabIndex = 115
		Me.picLinkTicket.TabStop = False
		'
		'Panel2
		'
		Me.Panel2.Controls.Add(Me.chkLinkedCancelable)
		Me.Panel2.Controls.Add(Me.chkFilterOUT)
		Me.Panel2.Controls.Add(Me.lblTickets)
		Me.Panel2.Controls.Add(Me.chkMultLinkTicket)
		Me.Panel2.Controls.Add(Me.txtFilterOut)
		Me.Panel2.Controls.Add(Me.lstTicket)
		Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel2.Location = New System.Drawing.Point(3, 3)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(972, 323)
		Me.Panel2.TabIndex = 118
		'
		'chkLinkedCancelable
		'
		Me.chkLinkedCancelable.AutoSize = True
		Me.chkLinkedCancelable.Location = New System.Drawing.Point(297, 6)
		Me.chkLinkedCancelable.Name = "chkLinkedCancelable"
		Me.chkLinkedCancelable.Size = New System.Drawing.Size(202, 20)
		Me.chkLinkedCancelable.TabIndex = 5
		Me.chkLinkedCancelable.Text = "Linked tickets cancelable alone"
		Me.chkLinkedCancelable.UseVisualStyleBackColor = True
		Me.chkLinkedCancelable.Visible = False
		'
		'chkFilterOUT
		'
		Me.chkFilterOUT.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
		Me.chkFilterOUT.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkFilterOUT.BackColor = System.Drawing.SystemColors.Control
		Me.chkFilterOUT.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkFilterOUT.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkFilterOUT.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkFilterOUT.Image = CType(resources.GetObject("chkFilterOUT.Image"), System.Drawing.Image)
		Me.chkFilterOUT.Location = New System.Drawing.Point(943, 4)
		Me.chkFilterOUT.Name = "chkFilterOUT"
		Me.chkFilterOUT.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkFilterOUT.Size = New System.Drawing.Size(25, 25)
		Me.chkFilterOUT.TabIndex = 4
		Me.chkFilterOUT.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.chkFilterOUT.UseVisualStyleBackColor = True
		'
		'lblTickets
		'
		Me.lblTickets.AutoSize = True
		Me.lblTickets.BackColor = System.Drawing.SystemColors.Control
		Me.lblTickets.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTickets.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTickets.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTickets.Location = New System.Drawing.Point(28, 8)
		Me.lblTickets.Name = "lblTickets"
		Me.lblTickets.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTickets.Size = New System.Drawing.Size(50, 16)
		Me.lblTickets.TabIndex = 1
		Me.lblTickets.Text = "&Titres :"
		'
		'chkMultLinkTicket
		'
		Me.chkMultLinkTicket.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultLinkTicket.ImageIndex = 0
		Me.chkMultLinkTicket.Location = New System.Drawing.Point(4, 8)
		Me.chkMultLinkTicket.Name = "chkMultLinkTicket"
		Me.chkMultLinkTicket.RedGreenMode = True
		Me.chkMultLinkTicket.Size = New System.Drawing.Size(16, 16)
		Me.chkMultLinkTicket.TabIndex = 0
		Me.chkMultLinkTicket.Visible = False
		'
		'txtFilterOut
		'
		Me.txtFilterOut.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
		Me.txtFilterOut.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtFilterOut.Location = New System.Drawing.Point(869, 5)
		Me.txtFilterOut.MaxLength = 5
		Me.txtFilterOut.Name = "txtFilterOut"
		Me.txtFilterOut.Size = New System.Drawing.Size(68, 22)
		Me.txtFilterOut.TabIndex = 3
		'
		'lstTicket
		'
		Me.lstTicket.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lstTicket.BackColor = System.Drawing.SystemColors.Window
		Me.lstTicket.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstTicket.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstTicket.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstTicket.IntegralHeight = False
		Me.lstTicket.ItemHeight = 16
		Me.lstTicket.Location = New System.Drawing.Point(3, 31)
		Me.lstTicket.Name = "lstTicket"
		Me.lstTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstTicket.Size = New System.Drawing.Size(965, 289)
		Me.lstTicket.Sorted = True
		Me.lstTicket.TabIndex = 2
		'
		'TableLayoutPanel9
		'
		Me.TableLayoutPanel9.ColumnCount = 1
		Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel9.Controls.Add(Me.cmdAddLink, 0, 0)
		Me.TableLayoutPanel9.Controls.Add(Me.cmdDeleteLink, 0, 1)
		Me.TableLayoutPanel9.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel9.Location = New System.Drawing.Point(981, 3)
		Me.TableLayoutPanel9.Name = "TableLayoutPanel9"
		Me.TableLayoutPanel9.RowCount = 2
		Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 62.30367!))
		Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 37.69633!))
		Me.TableLayoutPanel9.Size = New System.Drawing.Size(105, 323)
		Me.TableLayoutPanel9.TabIndex = 119
		'
		'cmdAddLink
		'
		Me.cmdAddLink.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.cmdAddLink.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAddLink.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAddLink.Enabled = False
		Me.cmdAddLink.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAddLink.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAddLink.Location = New System.Drawing.Point(3, 171)
		Me.cmdAddLink.Name = "cmdAddLink"
		Me.cmdAddLink.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAddLink.Size = New System.Drawing.Size(99, 27)
		Me.cmdAddLink.TabIndex = 5
		Me.cmdAddLink.Text = "A&jouter"
		Me.cmdAddLink.UseVisualStyleBackColor = True
		'
		'cmdDeleteLink
		'
		Me.cmdDeleteLink.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDeleteLink.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDeleteLink.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDeleteLink.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDeleteLink.Location = New System.Drawing.Point(3, 204)
		Me.cmdDeleteLink.Name = "cmdDeleteLink"
		Me.cmdDeleteLink.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDeleteLink.Size = New System.Drawing.Size(99, 27)
		Me.cmdDeleteLink.TabIndex = 6
		Me.cmdDeleteLink.Text = "&Supprimer"
		Me.cmdDeleteLink.UseVisualStyleBackColor = True
		'
		'_SSTab1_TabPage4
		'
		Me._SSTab1_TabPage4.Controls.Add(Me.TableLayoutPanel11)
		Me._SSTab1_TabPage4.Controls.Add(Me.chkB2CRequired)
		Me._SSTab1_TabPage4.Controls.Add(Me.chkMultB2CRequired)
		Me._SSTab1_TabPage4.Location = New System.Drawing.Point(4, 29)
		Me._SSTab1_TabPage4.Name = "_SSTab1_TabPage4"
		Me._SSTab1_TabPage4.Size = New System.Drawing.Size(1095, 568)
		Me._SSTab1_TabPage4.TabIndex = 4
		Me._SSTab1_TabPage4.Text = "In&fo complémentaires"
		'
		'TableLayoutPanel11
		'
		Me.TableLayoutPanel11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
		Me.TableLayoutPanel11.ColumnCount = 2
		Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 111.0!))
		Me.TableLayoutPanel11.Controls.Add(Me.Panel8, 0, 0)
		Me.TableLayoutPanel11.Controls.Add(Me.Panel12, 0, 1)
		Me.TableLayoutPanel11.Controls.Add(Me.TableLayoutPanel10, 1, 0)
		Me.TableLayoutPanel11.Location = New System.Drawing.Point(3, 36)
		Me.TableLayoutPanel11.Name = "TableLayoutPanel11"
		Me.TableLayoutPanel11.RowCount = 2
		Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel11.Size = New System.Drawing.Size(1086, 529)
		Me.TableLayoutPanel11.TabIndex = 126
		'
		'Panel8
		'
		Me.Panel8.Controls.Add(Me.lstMoreInfo)
		Me.Panel8.Controls.Add(Me.lblMoreInfos)
		Me.Panel8.Controls.Add(Me.chkMultMI)
		Me.Panel8.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel8.Location = New System.Drawing.Point(3, 3)
		Me.Panel8.Name = "Panel8"
		Me.Panel8.Size = New System.Drawing.Size(969, 258)
		Me.Panel8.TabIndex = 123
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
		Me.lstMoreInfo.IntegralHeight = False
		Me.lstMoreInfo.ItemHeight = 16
		Me.lstMoreInfo.Location = New System.Drawing.Point(3, 22)
		Me.lstMoreInfo.Name = "lstMoreInfo"
		Me.lstMoreInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstMoreInfo.Size = New System.Drawing.Size(961, 235)
		Me.lstMoreInfo.Sorted = True
		Me.lstMoreInfo.TabIndex = 2
		'
		'lblMoreInfos
		'
		Me.lblMoreInfos.AutoSize = True
		Me.lblMoreInfos.BackColor = System.Drawing.SystemColors.Control
		Me.lblMoreInfos.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMoreInfos.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMoreInfos.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMoreInfos.Location = New System.Drawing.Point(23, 3)
		Me.lblMoreInfos.Name = "lblMoreInfos"
		Me.lblMoreInfos.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMoreInfos.Size = New System.Drawing.Size(191, 16)
		Me.lblMoreInfos.TabIndex = 1
		Me.lblMoreInfos.Text = "Informations com&plémentaires :"
		'
		'chkMultMI
		'
		Me.chkMultMI.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultMI.ImageIndex = 0
		Me.chkMultMI.Location = New System.Drawing.Point(3, 3)
		Me.chkMultMI.Name = "chkMultMI"
		Me.chkMultMI.RedGreenMode = True
		Me.chkMultMI.Size = New System.Drawing.Size(16, 16)
		Me.chkMultMI.TabIndex = 0
		Me.chkMultMI.Visible = False
		'
		'Panel12
		'
		Me.TableLayoutPanel11.SetColumnSpan(Me.Panel12, 2)
		Me.Panel12.Controls.Add(Me.ListMoreInfo)
		Me.Panel12.Controls.Add(Me.lblMorenfolink)
		Me.Panel12.Controls.Add(Me.picInfo)
		Me.Panel12.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel12.Location = New System.Drawing.Point(3, 267)
		Me.Panel12.Name = "Panel12"
		Me.Panel12.Size = New System.Drawing.Size(1080, 259)
		Me.Panel12.TabIndex = 125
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
		Me.ListMoreInfo.Location = New System.Drawing.Point(4, 28)
		Me.ListMoreInfo.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
		Me.ListMoreInfo.Name = "ListMoreInfo"
		Me.ListMoreInfo.PreviewInfo.Location = New System.Drawing.Point(0, 0)
		Me.ListMoreInfo.PreviewInfo.Size = New System.Drawing.Size(0, 0)
		Me.ListMoreInfo.PreviewInfo.ZoomFactor = 75.0R
		Me.ListMoreInfo.PrintInfo.PageSettings = CType(resources.GetObject("ListMoreInfo.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
		Me.ListMoreInfo.RowHeight = 15
		Me.ListMoreInfo.Size = New System.Drawing.Size(1072, 228)
		Me.ListMoreInfo.TabIndex = 6
		Me.ListMoreInfo.Text = "C1TrueDBGrid1"
		Me.ListMoreInfo.PropBag = resources.GetString("ListMoreInfo.PropBag")
		'
		'lblMorenfolink
		'
		Me.lblMorenfolink.AutoSize = True
		Me.lblMorenfolink.BackColor = System.Drawing.SystemColors.Control
		Me.lblMorenfolink.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMorenfolink.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMorenfolink.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMorenfolink.Location = New System.Drawing.Point(24, 3)
		Me.lblMorenfolink.Name = "lblMorenfolink"
		Me.lblMorenfolink.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMorenfolink.Size = New System.Drawing.Size(267, 16)
		Me.lblMorenfolink.TabIndex = 5
		Me.lblMorenfolink.Text = "Infor&mations complémentaires du titre :"
		'
		'picInfo
		'
		Me.picInfo.BackColor = System.Drawing.SystemColors.Control
		Me.picInfo.Cursor = System.Windows.Forms.Cursors.Default
		Me.picInfo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picInfo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.picInfo.Image = CType(resources.GetObject("picInfo.Image"), System.Drawing.Image)
		Me.picInfo.Location = New System.Drawing.Point(4, 3)
		Me.picInfo.Name = "picInfo"
		Me.picInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picInfo.Size = New System.Drawing.Size(16, 16)
		Me.picInfo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.picInfo.TabIndex = 70
		Me.picInfo.TabStop = False
		'
		'TableLayoutPanel10
		'
		Me.TableLayoutPanel10.ColumnCount = 1
		Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel10.Controls.Add(Me.cmdAddMoreInfo, 0, 0)
		Me.TableLayoutPanel10.Controls.Add(Me.cmdDeleteMoreInfo, 0, 1)
		Me.TableLayoutPanel10.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TableLayoutPanel10.Location = New System.Drawing.Point(978, 3)
		Me.TableLayoutPanel10.Name = "TableLayoutPanel10"
		Me.TableLayoutPanel10.RowCount = 2
		Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 57.53425!))
		Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 42.46575!))
		Me.TableLayoutPanel10.Size = New System.Drawing.Size(105, 258)
		Me.TableLayoutPanel10.TabIndex = 124
		'
		'cmdAddMoreInfo
		'
		Me.cmdAddMoreInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.cmdAddMoreInfo.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAddMoreInfo.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAddMoreInfo.Enabled = False
		Me.cmdAddMoreInfo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAddMoreInfo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAddMoreInfo.Location = New System.Drawing.Point(3, 118)
		Me.cmdAddMoreInfo.Name = "cmdAddMoreInfo"
		Me.cmdAddMoreInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAddMoreInfo.Size = New System.Drawing.Size(99, 27)
		Me.cmdAddMoreInfo.TabIndex = 3
		Me.cmdAddMoreInfo.Text = "A&jouter"
		Me.cmdAddMoreInfo.UseVisualStyleBackColor = True
		'
		'cmdDeleteMoreInfo
		'
		Me.cmdDeleteMoreInfo.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDeleteMoreInfo.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDeleteMoreInfo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDeleteMoreInfo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDeleteMoreInfo.Location = New System.Drawing.Point(3, 151)
		Me.cmdDeleteMoreInfo.Name = "cmdDeleteMoreInfo"
		Me.cmdDeleteMoreInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDeleteMoreInfo.Size = New System.Drawing.Size(99, 27)
		Me.cmdDeleteMoreInfo.TabIndex = 4
		Me.cmdDeleteMoreInfo.Text = "&Supprimer"
		Me.cmdDeleteMoreInfo.UseVisualStyleBackColor = True
		'
		'chkB2CRequired
		'
		Me.chkB2CRequired.AutoSize = True
		Me.chkB2CRequired.Location = New System.Drawing.Point(32, 10)
		Me.chkB2CRequired.Name = "chkB2CRequired"
		Me.chkB2CRequired.Size = New System.Drawing.Size(104, 20)
		Me.chkB2CRequired.TabIndex = 122
		Me.chkB2CRequired.Text = "B2C Required"
		Me.chkB2CRequired.UseVisualStyleBackColor = True
		'
		'chkMultB2CRequired
		'
		Me.chkMultB2CRequired.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultB2CRequired.ImageIndex = 0
		Me.chkMultB2CRequired.Location = New System.Drawing.Point(10, 11)
		Me.chkMultB2CRequired.Name = "chkMultB2CRequired"
		Me.chkMultB2CRequired.RedGreenMode = True
		Me.chkMultB2CRequired.Size = New System.Drawing.Size(16, 16)
		Me.chkMultB2CRequired.TabIndex = 121
		Me.chkMultB2CRequired.Visible = False
		'
		'_SSTab1_TabPage5
		'
		Me._SSTab1_TabPage5.Controls.Add(Me.fraDepositRequired)
		Me._SSTab1_TabPage5.Controls.Add(Me.fraAccessPermissionType)
		Me._SSTab1_TabPage5.Controls.Add(Me.fraReloading)
		Me._SSTab1_TabPage5.Controls.Add(Me.fraRefundTicket)
		Me._SSTab1_TabPage5.Location = New System.Drawing.Point(4, 29)
		Me._SSTab1_TabPage5.Name = "_SSTab1_TabPage5"
		Me._SSTab1_TabPage5.Size = New System.Drawing.Size(1095, 568)
		Me._SSTab1_TabPage5.TabIndex = 5
		Me._SSTab1_TabPage5.Text = "Controle d'accès"
		'
		'fraDepositRequired
		'
		Me.fraDepositRequired.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraDepositRequired.Controls.Add(Me.chkDepositRequired)
		Me.fraDepositRequired.Controls.Add(Me.chkMultDepositRequired)
		Me.fraDepositRequired.Location = New System.Drawing.Point(16, 155)
		Me.fraDepositRequired.Name = "fraDepositRequired"
		Me.fraDepositRequired.Size = New System.Drawing.Size(1064, 63)
		Me.fraDepositRequired.TabIndex = 3
		Me.fraDepositRequired.TabStop = False
		Me.fraDepositRequired.Text = "Deposit Required"
		'
		'chkDepositRequired
		'
		Me.chkDepositRequired.AutoSize = True
		Me.chkDepositRequired.Location = New System.Drawing.Point(32, 21)
		Me.chkDepositRequired.Name = "chkDepositRequired"
		Me.chkDepositRequired.Size = New System.Drawing.Size(121, 20)
		Me.chkDepositRequired.TabIndex = 3
		Me.chkDepositRequired.Text = "Deposit required"
		Me.chkDepositRequired.UseVisualStyleBackColor = True
		'
		'chkMultDepositRequired
		'
		Me.chkMultDepositRequired.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultDepositRequired.ImageIndex = 0
		Me.chkMultDepositRequired.Location = New System.Drawing.Point(7, 22)
		Me.chkMultDepositRequired.Name = "chkMultDepositRequired"
		Me.chkMultDepositRequired.RedGreenMode = True
		Me.chkMultDepositRequired.Size = New System.Drawing.Size(16, 16)
		Me.chkMultDepositRequired.TabIndex = 2
		Me.chkMultDepositRequired.Visible = False
		'
		'fraAccessPermissionType
		'
		Me.fraAccessPermissionType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraAccessPermissionType.BackColor = System.Drawing.SystemColors.Control
		Me.fraAccessPermissionType.Controls.Add(Me.chkPaylaterContractRefund)
		Me.fraAccessPermissionType.Controls.Add(Me.chkPaylaterContractOver)
		Me.fraAccessPermissionType.Controls.Add(Me.mskNumberOfMinuteUnits)
		Me.fraAccessPermissionType.Controls.Add(Me.GEcmbPaylaterContractRefundType)
		Me.fraAccessPermissionType.Controls.Add(Me.GEcmbPaylaterContractOverType)
		Me.fraAccessPermissionType.Controls.Add(Me.gcmbPaylaterContractRefund)
		Me.fraAccessPermissionType.Controls.Add(Me.gcmbPaylaterContractOver)
		Me.fraAccessPermissionType.Controls.Add(Me.lblPaylaterContractRefund)
		Me.fraAccessPermissionType.Controls.Add(Me.lblPaylaterContractOver)
		Me.fraAccessPermissionType.Controls.Add(Me.chkDeposit)
		Me.fraAccessPermissionType.Controls.Add(Me.chkDepositAllowed)
		Me.fraAccessPermissionType.Controls.Add(Me.chkNumberOfUnits)
		Me.fraAccessPermissionType.Controls.Add(Me.lblNumberOfUnits)
		Me.fraAccessPermissionType.Controls.Add(Me.mskNumberOfUnits)
		Me.fraAccessPermissionType.Controls.Add(Me.gcmbPermissionType)
		Me.fraAccessPermissionType.Controls.Add(Me.chkPermissionType)
		Me.fraAccessPermissionType.Controls.Add(Me.lblPermissionType)
		Me.fraAccessPermissionType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraAccessPermissionType.Location = New System.Drawing.Point(16, 234)
		Me.fraAccessPermissionType.Name = "fraAccessPermissionType"
		Me.fraAccessPermissionType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraAccessPermissionType.Size = New System.Drawing.Size(1064, 245)
		Me.fraAccessPermissionType.TabIndex = 2
		Me.fraAccessPermissionType.TabStop = False
		Me.fraAccessPermissionType.Text = "Access control permission type"
		Me.fraAccessPermissionType.UseCompatibleTextRendering = True
		'
		'chkPaylaterContractRefund
		'
		Me.chkPaylaterContractRefund.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkPaylaterContractRefund.ImageIndex = 0
		Me.chkPaylaterContractRefund.Location = New System.Drawing.Point(7, 201)
		Me.chkPaylaterContractRefund.Name = "chkPaylaterContractRefund"
		Me.chkPaylaterContractRefund.RedGreenMode = True
		Me.chkPaylaterContractRefund.Size = New System.Drawing.Size(16, 16)
		Me.chkPaylaterContractRefund.TabIndex = 16
		Me.chkPaylaterContractRefund.Visible = False
		'
		'chkPaylaterContractOver
		'
		Me.chkPaylaterContractOver.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkPaylaterContractOver.ImageIndex = 0
		Me.chkPaylaterContractOver.Location = New System.Drawing.Point(7, 153)
		Me.chkPaylaterContractOver.Name = "chkPaylaterContractOver"
		Me.chkPaylaterContractOver.RedGreenMode = True
		Me.chkPaylaterContractOver.Size = New System.Drawing.Size(16, 16)
		Me.chkPaylaterContractOver.TabIndex = 15
		Me.chkPaylaterContractOver.Visible = False
		'
		'mskNumberOfMinuteUnits
		'
		Me.mskNumberOfMinuteUnits.BackColor = System.Drawing.SystemColors.Window
		Me.mskNumberOfMinuteUnits.BorderStyle = CType(1, Short)
		Me.mskNumberOfMinuteUnits.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskNumberOfMinuteUnits.FontBold = False
		Me.mskNumberOfMinuteUnits.FontSize = CType(10, Short)
		Me.mskNumberOfMinuteUnits.GEnabled = True
		Me.mskNumberOfMinuteUnits.Location = New System.Drawing.Point(185, 103)
		Me.mskNumberOfMinuteUnits.Mask = "##:##"
		Me.mskNumberOfMinuteUnits.MaxLength = CType(0, Short)
		Me.mskNumberOfMinuteUnits.Name = "mskNumberOfMinuteUnits"
		Me.mskNumberOfMinuteUnits.PasswordChar = Nothing
		Me.mskNumberOfMinuteUnits.PromptInclude = True
		Me.mskNumberOfMinuteUnits.Size = New System.Drawing.Size(56, 23)
		Me.mskNumberOfMinuteUnits.TabIndex = 7
		Me.mskNumberOfMinuteUnits.UpperLower = True
		'
		'GEcmbPaylaterContractRefundType
		'
		Me.GEcmbPaylaterContractRefundType.BoundText = ""
		Me.GEcmbPaylaterContractRefundType.DatabaseName = Nothing
		Me.GEcmbPaylaterContractRefundType.Domain = "0"
		Me.GEcmbPaylaterContractRefundType.EmptyAllowed = False
		Me.GEcmbPaylaterContractRefundType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GEcmbPaylaterContractRefundType.FontSize = 10
		Me.GEcmbPaylaterContractRefundType.GEnabled = True
		Me.GEcmbPaylaterContractRefundType.Language = Nothing
		Me.GEcmbPaylaterContractRefundType.Location = New System.Drawing.Point(185, 199)
		Me.GEcmbPaylaterContractRefundType.Name = "GEcmbPaylaterContractRefundType"
		Me.GEcmbPaylaterContractRefundType.Size = New System.Drawing.Size(162, 30)
		Me.GEcmbPaylaterContractRefundType.TabIndex = 13
		Me.GEcmbPaylaterContractRefundType.Visible = False
		'
		'GEcmbPaylaterContractOverType
		'
		Me.GEcmbPaylaterContractOverType.BoundText = ""
		Me.GEcmbPaylaterContractOverType.DatabaseName = Nothing
		Me.GEcmbPaylaterContractOverType.Domain = "0"
		Me.GEcmbPaylaterContractOverType.EmptyAllowed = False
		Me.GEcmbPaylaterContractOverType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GEcmbPaylaterContractOverType.FontSize = 10
		Me.GEcmbPaylaterContractOverType.GEnabled = True
		Me.GEcmbPaylaterContractOverType.Language = Nothing
		Me.GEcmbPaylaterContractOverType.Location = New System.Drawing.Point(185, 150)
		Me.GEcmbPaylaterContractOverType.Name = "GEcmbPaylaterContractOverType"
		Me.GEcmbPaylaterContractOverType.Size = New System.Drawing.Size(162, 30)
		Me.GEcmbPaylaterContractOverType.TabIndex = 10
		'
		'gcmbPaylaterContractRefund
		'
		Me.gcmbPaylaterContractRefund.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.gcmbPaylaterContractRefund.BackColor = System.Drawing.SystemColors.Window
		Me.gcmbPaylaterContractRefund.FontSize = CType(10, Short)
		Me.gcmbPaylaterContractRefund.GEnabled = True
		Me.gcmbPaylaterContractRefund.Location = New System.Drawing.Point(353, 197)
		Me.gcmbPaylaterContractRefund.Mask = Nothing
		Me.gcmbPaylaterContractRefund.MaxLength = CType(5, Short)
		Me.gcmbPaylaterContractRefund.Name = "gcmbPaylaterContractRefund"
		Me.gcmbPaylaterContractRefund.SelectedIndex = -1
		Me.gcmbPaylaterContractRefund.SelectedItem = Nothing
		Me.gcmbPaylaterContractRefund.Size = New System.Drawing.Size(705, 25)
		Me.gcmbPaylaterContractRefund.TabIndex = 14
		Me.gcmbPaylaterContractRefund.Tabul = True
		Me.gcmbPaylaterContractRefund.TextProportion = 0.14
		Me.gcmbPaylaterContractRefund.UpperLower = False
		Me.gcmbPaylaterContractRefund.Visible = False
		Me.gcmbPaylaterContractRefund.VisibleText = True
		'
		'gcmbPaylaterContractOver
		'
		Me.gcmbPaylaterContractOver.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.gcmbPaylaterContractOver.BackColor = System.Drawing.SystemColors.Window
		Me.gcmbPaylaterContractOver.FontSize = CType(10, Short)
		Me.gcmbPaylaterContractOver.GEnabled = True
		Me.gcmbPaylaterContractOver.Location = New System.Drawing.Point(353, 150)
		Me.gcmbPaylaterContractOver.Mask = Nothing
		Me.gcmbPaylaterContractOver.MaxLength = CType(5, Short)
		Me.gcmbPaylaterContractOver.Name = "gcmbPaylaterContractOver"
		Me.gcmbPaylaterContractOver.SelectedIndex = -1
		Me.gcmbPaylaterContractOver.SelectedItem = Nothing
		Me.gcmbPaylaterContractOver.Size = New System.Drawing.Size(705, 25)
		Me.gcmbPaylaterContractOver.TabIndex = 11
		Me.gcmbPaylaterContractOver.Tabul = True
		Me.gcmbPaylaterContractOver.TextProportion = 0.14
		Me.gcmbPaylaterContractOver.UpperLower = False
		Me.gcmbPaylaterContractOver.VisibleText = True
		'
		'lblPaylaterContractRefund
		'
		Me.lblPaylaterContractRefund.AutoSize = True
		Me.lblPaylaterContractRefund.BackColor = System.Drawing.SystemColors.Control
		Me.lblPaylaterContractRefund.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPaylaterContractRefund.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPaylaterContractRefund.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPaylaterContractRefund.Location = New System.Drawing.Point(29, 201)
		Me.lblPaylaterContractRefund.Name = "lblPaylaterContractRefund"
		Me.lblPaylaterContractRefund.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPaylaterContractRefund.Size = New System.Drawing.Size(150, 16)
		Me.lblPaylaterContractRefund.TabIndex = 12
		Me.lblPaylaterContractRefund.Text = "Paylater contract refund:"
		Me.lblPaylaterContractRefund.Visible = False
		'
		'lblPaylaterContractOver
		'
		Me.lblPaylaterContractOver.AutoSize = True
		Me.lblPaylaterContractOver.BackColor = System.Drawing.SystemColors.Control
		Me.lblPaylaterContractOver.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPaylaterContractOver.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPaylaterContractOver.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPaylaterContractOver.Location = New System.Drawing.Point(29, 153)
		Me.lblPaylaterContractOver.Name = "lblPaylaterContractOver"
		Me.lblPaylaterContractOver.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPaylaterContractOver.Size = New System.Drawing.Size(138, 16)
		Me.lblPaylaterContractOver.TabIndex = 9
		Me.lblPaylaterContractOver.Text = "Paylater contract over:"
		'
		'chkDeposit
		'
		Me.chkDeposit.AutoSize = True
		Me.chkDeposit.Location = New System.Drawing.Point(32, 22)
		Me.chkDeposit.Name = "chkDeposit"
		Me.chkDeposit.Size = New System.Drawing.Size(117, 20)
		Me.chkDeposit.TabIndex = 1
		Me.chkDeposit.Text = "Deposit allowed"
		Me.chkDeposit.UseVisualStyleBackColor = True
		'
		'chkDepositAllowed
		'
		Me.chkDepositAllowed.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkDepositAllowed.ImageIndex = 0
		Me.chkDepositAllowed.Location = New System.Drawing.Point(7, 23)
		Me.chkDepositAllowed.Name = "chkDepositAllowed"
		Me.chkDepositAllowed.RedGreenMode = True
		Me.chkDepositAllowed.Size = New System.Drawing.Size(16, 16)
		Me.chkDepositAllowed.TabIndex = 0
		Me.chkDepositAllowed.Visible = False
		'
		'chkNumberOfUnits
		'
		Me.chkNumberOfUnits.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkNumberOfUnits.ImageIndex = 0
		Me.chkNumberOfUnits.Location = New System.Drawing.Point(7, 106)
		Me.chkNumberOfUnits.Name = "chkNumberOfUnits"
		Me.chkNumberOfUnits.RedGreenMode = True
		Me.chkNumberOfUnits.Size = New System.Drawing.Size(16, 16)
		Me.chkNumberOfUnits.TabIndex = 5
		Me.chkNumberOfUnits.Visible = False
		'
		'lblNumberOfUnits
		'
		Me.lblNumberOfUnits.AutoSize = True
		Me.lblNumberOfUnits.BackColor = System.Drawing.SystemColors.Control
		Me.lblNumberOfUnits.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblNumberOfUnits.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblNumberOfUnits.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblNumberOfUnits.Location = New System.Drawing.Point(29, 106)
		Me.lblNumberOfUnits.Name = "lblNumberOfUnits"
		Me.lblNumberOfUnits.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblNumberOfUnits.Size = New System.Drawing.Size(104, 16)
		Me.lblNumberOfUnits.TabIndex = 6
		Me.lblNumberOfUnits.Text = "Number of units:"
		'
		'mskNumberOfUnits
		'
		Me.mskNumberOfUnits.BackColor = System.Drawing.SystemColors.Window
		Me.mskNumberOfUnits.BorderStyle = CType(1, Short)
		Me.mskNumberOfUnits.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskNumberOfUnits.FontBold = False
		Me.mskNumberOfUnits.FontSize = CType(10, Short)
		Me.mskNumberOfUnits.GEnabled = True
		Me.mskNumberOfUnits.Location = New System.Drawing.Point(185, 103)
		Me.mskNumberOfUnits.Mask = Nothing
		Me.mskNumberOfUnits.MaxLength = CType(0, Short)
		Me.mskNumberOfUnits.Name = "mskNumberOfUnits"
		Me.mskNumberOfUnits.PasswordChar = Nothing
		Me.mskNumberOfUnits.PromptInclude = True
		Me.mskNumberOfUnits.Size = New System.Drawing.Size(162, 23)
		Me.mskNumberOfUnits.TabIndex = 8
		Me.mskNumberOfUnits.UpperLower = True
		'
		'gcmbPermissionType
		'
		Me.gcmbPermissionType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.gcmbPermissionType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.gcmbPermissionType.Location = New System.Drawing.Point(185, 57)
		Me.gcmbPermissionType.Name = "gcmbPermissionType"
		Me.gcmbPermissionType.Size = New System.Drawing.Size(873, 24)
		Me.gcmbPermissionType.TabIndex = 4
		'
		'chkPermissionType
		'
		Me.chkPermissionType.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkPermissionType.ImageIndex = 0
		Me.chkPermissionType.Location = New System.Drawing.Point(7, 61)
		Me.chkPermissionType.Name = "chkPermissionType"
		Me.chkPermissionType.RedGreenMode = True
		Me.chkPermissionType.Size = New System.Drawing.Size(16, 16)
		Me.chkPermissionType.TabIndex = 2
		Me.chkPermissionType.Visible = False
		'
		'lblPermissionType
		'
		Me.lblPermissionType.AutoSize = True
		Me.lblPermissionType.BackColor = System.Drawing.SystemColors.Control
		Me.lblPermissionType.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPermissionType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPermissionType.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPermissionType.Location = New System.Drawing.Point(29, 60)
		Me.lblPermissionType.Name = "lblPermissionType"
		Me.lblPermissionType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPermissionType.Size = New System.Drawing.Size(107, 16)
		Me.lblPermissionType.TabIndex = 3
		Me.lblPermissionType.Text = "Permission Type:"
		'
		'fraReloading
		'
		Me.fraReloading.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraReloading.BackColor = System.Drawing.SystemColors.Control
		Me.fraReloading.Controls.Add(Me.chkReloadTicketGroup)
		Me.fraReloading.Controls.Add(Me.gcmbReloadTicketGroup)
		Me.fraReloading.Controls.Add(Me.lblReloadTicketGroup)
		Me.fraReloading.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraReloading.Location = New System.Drawing.Point(16, 83)
		Me.fraReloading.Name = "fraReloading"
		Me.fraReloading.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraReloading.Size = New System.Drawing.Size(1064, 56)
		Me.fraReloading.TabIndex = 1
		Me.fraReloading.TabStop = False
		Me.fraReloading.Text = "&Reloading"
		Me.fraReloading.UseCompatibleTextRendering = True
		'
		'chkReloadTicketGroup
		'
		Me.chkReloadTicketGroup.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkReloadTicketGroup.ImageIndex = 0
		Me.chkReloadTicketGroup.Location = New System.Drawing.Point(7, 23)
		Me.chkReloadTicketGroup.Name = "chkReloadTicketGroup"
		Me.chkReloadTicketGroup.RedGreenMode = True
		Me.chkReloadTicketGroup.Size = New System.Drawing.Size(16, 16)
		Me.chkReloadTicketGroup.TabIndex = 0
		Me.chkReloadTicketGroup.Visible = False
		'
		'gcmbReloadTicketGroup
		'
		Me.gcmbReloadTicketGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.gcmbReloadTicketGroup.BackColor = System.Drawing.SystemColors.Window
		Me.gcmbReloadTicketGroup.FontSize = CType(10, Short)
		Me.gcmbReloadTicketGroup.GEnabled = True
		Me.gcmbReloadTicketGroup.Location = New System.Drawing.Point(185, 20)
		Me.gcmbReloadTicketGroup.Mask = Nothing
		Me.gcmbReloadTicketGroup.MaxLength = CType(5, Short)
		Me.gcmbReloadTicketGroup.Name = "gcmbReloadTicketGroup"
		Me.gcmbReloadTicketGroup.SelectedIndex = -1
		Me.gcmbReloadTicketGroup.SelectedItem = Nothing
		Me.gcmbReloadTicketGroup.Size = New System.Drawing.Size(873, 25)
		Me.gcmbReloadTicketGroup.TabIndex = 2
		Me.gcmbReloadTicketGroup.Tabul = True
		Me.gcmbReloadTicketGroup.TextProportion = 0.16
		Me.gcmbReloadTicketGroup.UpperLower = False
		Me.gcmbReloadTicketGroup.VisibleText = True
		'
		'lblReloadTicketGroup
		'
		Me.lblReloadTicketGroup.AutoSize = True
		Me.lblReloadTicketGroup.BackColor = System.Drawing.SystemColors.Control
		Me.lblReloadTicketGroup.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblReloadTicketGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblReloadTicketGroup.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblReloadTicketGroup.Location = New System.Drawing.Point(29, 23)
		Me.lblReloadTicketGroup.Name = "lblReloadTicketGroup"
		Me.lblReloadTicketGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblReloadTicketGroup.Size = New System.Drawing.Size(84, 16)
		Me.lblReloadTicketGroup.TabIndex = 1
		Me.lblReloadTicketGroup.Text = "Ticket group:"
		'
		'fraRefundTicket
		'
		Me.fraRefundTicket.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraRefundTicket.BackColor = System.Drawing.SystemColors.Control
		Me.fraRefundTicket.Controls.Add(Me.chkMultiRefundTicket)
		Me.fraRefundTicket.Controls.Add(Me.GcmbRefunfdTicket)
		Me.fraRefundTicket.Controls.Add(Me.lblRefundTicket)
		Me.fraRefundTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraRefundTicket.Location = New System.Drawing.Point(16, 11)
		Me.fraRefundTicket.Name = "fraRefundTicket"
		Me.fraRefundTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraRefundTicket.Size = New System.Drawing.Size(1064, 56)
		Me.fraRefundTicket.TabIndex = 0
		Me.fraRefundTicket.TabStop = False
		Me.fraRefundTicket.Text = "&Rachat"
		Me.fraRefundTicket.UseCompatibleTextRendering = True
		'
		'chkMultiRefundTicket
		'
		Me.chkMultiRefundTicket.Appearance = System.Windows.Forms.Appearance.Button
		Me.chkMultiRefundTicket.ImageIndex = 0
		Me.chkMultiRefundTicket.Location = New System.Drawing.Point(7, 23)
		Me.chkMultiRefundTicket.Name = "chkMultiRefundTicket"
		Me.chkMultiRefundTicket.RedGreenMode = True
		Me.chkMultiRefundTicket.Size = New System.Drawing.Size(16, 16)
		Me.chkMultiRefundTicket.TabIndex = 0
		Me.chkMultiRefundTicket.Visible = False
		'
		'GcmbRefunfdTicket
		'
		Me.GcmbRefunfdTicket.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GcmbRefunfdTicket.BackColor = System.Drawing.SystemColors.Window
		Me.GcmbRefunfdTicket.FontSize = CType(10, Short)
		Me.GcmbRefunfdTicket.GEnabled = True
		Me.GcmbRefunfdTicket.Location = New System.Drawing.Point(185, 20)
		Me.GcmbRefunfdTicket.Mask = Nothing
		Me.GcmbRefunfdTicket.MaxLength = CType(7, Short)
		Me.GcmbRefunfdTicket.Name = "GcmbRefunfdTicket"
		Me.GcmbRefunfdTicket.SelectedIndex = -1
		Me.GcmbRefunfdTicket.SelectedItem = Nothing
		Me.GcmbRefunfdTicket.Size = New System.Drawing.Size(873, 25)
		Me.GcmbRefunfdTicket.TabIndex = 2
		Me.GcmbRefunfdTicket.Tabul = True
		Me.GcmbRefunfdTicket.TextProportion = 0.16
		Me.GcmbRefunfdTicket.UpperLower = False
		Me.GcmbRefunfdTicket.VisibleText = True
		'
		'lblRefundTicket
		'
		Me.lblRefundTicket.AutoSize = True
		Me.lblRefundTicket.BackColor = System.Drawing.SystemColors.Control
		Me.lblRefundTicket.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblRefundTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblRefundTicket.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblRefundTicket.Location = New System.Drawing.Point(29, 23)
		Me.lblRefundTicket.Name = "lblRefundTicket"
		Me.lblRefundTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblRefundTicket.Size = New System.Drawing.Size(44, 16)
		Me.lblRefundTicket.TabIndex = 1
		Me.lblRefundTicket.Text = "Titre :"
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(609, 3)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
		Me.cmdCancel.TabIndex = 3
		Me.cmdCancel.Text = "&Annuler"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdOk
		'
		Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOk.Enabled = False
		Me.cmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOk.Location = New System.Drawing.Point(523, 3)
		Me.cmdOk.Name = "cmdOk"
		Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOk.Size = New System.Drawing.Size(80, 27)
		Me.cmdOk.TabIndex = 2
		Me.cmdOk.Text = "&OK"
		Me.cmdOk.UseVisualStyleBackColor = True
		'
		'fraId
		'
		Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraId.BackColor = System.Drawing.SystemColors.Control
		Me.fraId.Controls.Add(Me.picPT)
		Me.fraId.Controls.Add(Me.lblCompanyCode)
		Me.fraId.Controls.Add(Me.lblCompany)
		Me.fraId.Controls.Add(Me.picTicket)
		Me.fraId.Controls.Add(Me.lstCodes)
		Me.fraId.Controls.Add(Me.lblCodeValue)
		Me.fraId.Controls.Add(Me.lblvalMinUnit)
		Me.fraId.Controls.Add(Me.lblCodes)
		Me.fraId.Controls.Add(Me.lblCode)
		Me.fraId.Controls.Add(Me.lblMinUnit)
		Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraId.Location = New System.Drawing.Point(5, 0)
		Me.fraId.Name = "fraId"
		Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraId.Size = New System.Drawing.Size(1103, 55)
		Me.fraId.TabIndex = 0
		Me.fraId.TabStop = False
		Me.fraId.Text = "Identification"
		Me.fraId.UseCompatibleTextRendering = True
		'
		'picPT
		'
		Me.picPT.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
		Me.picPT.BackColor = System.Drawing.SystemColors.Control
		Me.picPT.Cursor = System.Windows.Forms.Cursors.Default
		Me.picPT.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picPT.ForeColor = System.Drawing.SystemColors.ControlText
		Me.picPT.Image = CType(resources.GetObject("picPT.Image"), System.Drawing.Image)
		Me.picPT.Location = New System.Drawing.Point(1061, 14)
		Me.picPT.Name = "picPT"
		Me.picPT.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picPT.Size = New System.Drawing.Size(32, 32)
		Me.picPT.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.picPT.TabIndex = 68
		Me.picPT.TabStop = False
		'
		'lblCompanyCode
		'
		Me.lblCompanyCode.AutoSize = True
		Me.lblCompanyCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCompanyCode.ForeColor = System.Drawing.Color.Navy
		Me.lblCompanyCode.Location = New System.Drawing.Point(561, 23)
		Me.lblCompanyCode.Name = "lblCompanyCode"
		Me.lblCompanyCode.Size = New System.Drawing.Size(26, 16)
		Me.lblCompanyCode.TabIndex = 67
		Me.lblCompanyCode.Text = "XX"
		'
		'lblCompany
		'
		Me.lblCompany.AutoSize = True
		Me.lblCompany.Location = New System.Drawing.Point(455, 23)
		Me.lblCompany.Name = "lblCompany"
		Me.lblCompany.Size = New System.Drawing.Size(99, 16)
		Me.lblCompany.TabIndex = 66
		Me.lblCompany.Text = "CompanyCode :"
		'
		'picTicket
		'
		Me.picTicket.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
		Me.picTicket.BackColor = System.Drawing.SystemColors.Control
		Me.picTicket.Cursor = System.Windows.Forms.Cursors.Default
		Me.picTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picTicket.ForeColor = System.Drawing.SystemColors.ControlText
		Me.picTicket.Image = CType(resources.GetObject("picTicket.Image"), System.Drawing.Image)
		Me.picTicket.Location = New System.Drawing.Point(1061, 14)
		Me.picTicket.Name = "picTicket"
		Me.picTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picTicket.Size = New System.Drawing.Size(32, 32)
		Me.picTicket.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.picTicket.TabIndex = 60
		Me.picTicket.TabStop = False
		'
		'lstCodes
		'
		Me.lstCodes.BackColor = System.Drawing.SystemColors.ActiveBorder
		Me.lstCodes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lstCodes.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstCodes.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstCodes.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lstCodes.ItemHeight = 16
		Me.lstCodes.Location = New System.Drawing.Point(153, 14)
		Me.lstCodes.Name = "lstCodes"
		Me.lstCodes.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstCodes.Size = New System.Drawing.Size(81, 34)
		Me.lstCodes.Sorted = True
		Me.lstCodes.TabIndex = 58
		Me.lstCodes.Visible = False
		'
		'lblCodeValue
		'
		Me.lblCodeValue.AutoSize = True
		Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
		Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblCodeValue.Location = New System.Drawing.Point(140, 23)
		Me.lblCodeValue.Name = "lblCodeValue"
		Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCodeValue.Size = New System.Drawing.Size(39, 16)
		Me.lblCodeValue.TabIndex = 65
		Me.lblCodeValue.Text = "code"
		'
		'lblvalMinUnit
		'
		Me.lblvalMinUnit.BackColor = System.Drawing.SystemColors.Control
		Me.lblvalMinUnit.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblvalMinUnit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblvalMinUnit.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblvalMinUnit.Location = New System.Drawing.Point(410, 23)
		Me.lblvalMinUnit.Name = "lblvalMinUnit"
		Me.lblvalMinUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblvalMinUnit.Size = New System.Drawing.Size(81, 21)
		Me.lblvalMinUnit.TabIndex = 64
		'
		'lblCodes
		'
		Me.lblCodes.AutoSize = True
		Me.lblCodes.BackColor = System.Drawing.SystemColors.Control
		Me.lblCodes.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCodes.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCodes.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCodes.Location = New System.Drawing.Point(17, 23)
		Me.lblCodes.Name = "lblCodes"
		Me.lblCodes.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCodes.Size = New System.Drawing.Size(109, 16)
		Me.lblCodes.TabIndex = 59
		Me.lblCodes.Text = "Codes des titres :"
		Me.lblCodes.Visible = False
		'
		'lblCode
		'
		Me.lblCode.AutoSize = True
		Me.lblCode.BackColor = System.Drawing.SystemColors.Control
		Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCode.Location = New System.Drawing.Point(84, 23)
		Me.lblCode.Name = "lblCode"
		Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCode.Size = New System.Drawing.Size(46, 16)
		Me.lblCode.TabIndex = 57
		Me.lblCode.Text = "Code :"
		'
		'lblMinUnit
		'
		Me.lblMinUnit.AutoSize = True
		Me.lblMinUnit.BackColor = System.Drawing.SystemColors.Control
		Me.lblMinUnit.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMinUnit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMinUnit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMinUnit.Location = New System.Drawing.Point(274, 23)
		Me.lblMinUnit.Name = "lblMinUnit"
		Me.lblMinUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMinUnit.Size = New System.Drawing.Size(81, 16)
		Me.lblMinUnit.TabIndex = 56
		Me.lblMinUnit.Text = "Usage min. :"
		'
		'panelValidationButtons
		'
		Me.panelValidationButtons.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
		Me.panelValidationButtons.Controls.Add(Me.cmdHelp)
		Me.panelValidationButtons.Controls.Add(Me.cmdCancel)
		Me.panelValidationButtons.Controls.Add(Me.cmdOk)
		Me.panelValidationButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
		Me.panelValidationButtons.Location = New System.Drawing.Point(330, 671)
		Me.panelValidationButtons.Name = "panelValidationButtons"
		Me.panelValidationButtons.Size = New System.Drawing.Size(778, 33)
		Me.panelValidationButtons.TabIndex = 7
		'
		'mdiTicket
		'
		Me.AcceptButton = Me.cmdOk
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(1116, 716)
		Me.Controls.Add(Me.panelValidationButtons)
		Me.Controls.Add(Me.SSTab1)
		Me.Controls.Add(Me.fraId)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 27)
		Me.MinimumSize = New System.Drawing.Size(799, 519)
		Me.Name = "mdiTicket"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Titre"
		Me.SSTab1.ResumeLayout(False)
		Me._SSTab1_TabPage0.ResumeLayout(False)
		Me._SSTab1_TabPage0.PerformLayout()
		Me.TableLayoutPanel1.ResumeLayout(False)
		Me.fraCalculMode.ResumeLayout(False)
		Me.fraCalculMode.PerformLayout()
		Me.pnlReferenceList.ResumeLayout(False)
		Me.pnlReferenceList.PerformLayout()
		CType(Me.GcmbRefDate, System.ComponentModel.ISupportInitialize).EndInit()
		Me.pnlValidityFixedDate.ResumeLayout(False)
		Me.pnlValidityFixedDate.PerformLayout()
		CType(Me.mskDate, System.ComponentModel.ISupportInitialize).EndInit()
		Me.pnlValidityTicket.ResumeLayout(False)
		Me.pnlValidityTicket.PerformLayout()
		CType(Me.GEComboDuration, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskDuration, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraValid.ResumeLayout(False)
		Me.fraValid.PerformLayout()
		CType(Me.GComboCalendar, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GEcmbSaleValidityRule, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraTariffing.ResumeLayout(False)
		Me.fraTariffing.PerformLayout()
		CType(Me.GComboTax, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskMaxUnit, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
		Me._SSTab1_TabPage1.ResumeLayout(False)
		Me.TableLayoutPanel2.ResumeLayout(False)
		Me.TableLayoutPanel5.ResumeLayout(False)
		Me.TableLayoutPanel4.ResumeLayout(False)
		Me.Panel1.ResumeLayout(False)
		Me.Panel1.PerformLayout()
		Me.Panel6.ResumeLayout(False)
		Me.Panel6.PerformLayout()
		CType(Me.ListPrint, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.picFormat, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel4.ResumeLayout(False)
		Me.Panel4.PerformLayout()
		Me.Panel3.ResumeLayout(False)
		Me.Panel3.PerformLayout()
		CType(Me.picSupport, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GComboDuplicatePrintingFormat, System.ComponentModel.ISupportInitialize).EndInit()
		Me._SSTab1_TabPage2.ResumeLayout(False)
		Me.TableLayoutPanel3.ResumeLayout(False)
		Me.TableLayoutPanel7.ResumeLayout(False)
		Me.TableLayoutPanel6.ResumeLayout(False)
		Me.Panel7.ResumeLayout(False)
		Me.Panel7.PerformLayout()
		Me.Panel10.ResumeLayout(False)
		Me.Panel10.PerformLayout()
		CType(Me.ListCPrint, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.picCFormat, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel11.ResumeLayout(False)
		Me.Panel11.PerformLayout()
		Me.Panel9.ResumeLayout(False)
		Me.Panel9.PerformLayout()
		CType(Me.picCSupport, System.ComponentModel.ISupportInitialize).EndInit()
		Me._SSTab1_TabPage3.ResumeLayout(False)
		Me.TableLayoutPanel8.ResumeLayout(False)
		Me.Panel5.ResumeLayout(False)
		Me.Panel5.PerformLayout()
		CType(Me.TDBGridLinkTicket, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.picLinkTicket, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel2.ResumeLayout(False)
		Me.Panel2.PerformLayout()
		Me.TableLayoutPanel9.ResumeLayout(False)
		Me._SSTab1_TabPage4.ResumeLayout(False)
		Me._SSTab1_TabPage4.PerformLayout()
		Me.TableLayoutPanel11.ResumeLayout(False)
		Me.Panel8.ResumeLayout(False)
		Me.Panel8.PerformLayout()
		Me.Panel12.ResumeLayout(False)
		Me.Panel12.PerformLayout()
		CType(Me.ListMoreInfo, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.picInfo, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TableLayoutPanel10.ResumeLayout(False)
		Me._SSTab1_TabPage5.ResumeLayout(False)
		Me.fraDepositRequired.ResumeLayout(False)
		Me.fraDepositRequired.PerformLayout()
		Me.fraAccessPermissionType.ResumeLayout(False)
		Me.fraAccessPermissionType.PerformLayout()
		CType(Me.mskNumberOfMinuteUnits, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GEcmbPaylaterContractRefundType, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GEcmbPaylaterContractOverType, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.gcmbPaylaterContractRefund, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.gcmbPaylaterContractOver, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskNumberOfUnits, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraReloading.ResumeLayout(False)
		Me.fraReloading.PerformLayout()
		CType(Me.gcmbReloadTicketGroup, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraRefundTicket.ResumeLayout(False)
		Me.fraRefundTicket.PerformLayout()
		CType(Me.GcmbRefunfdTicket, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraId.ResumeLayout(False)
		Me.fraId.PerformLayout()
		CType(Me.picPT, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.picTicket, System.ComponentModel.ISupportInitialize).EndInit()
		Me.panelValidationButtons.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region
End Class

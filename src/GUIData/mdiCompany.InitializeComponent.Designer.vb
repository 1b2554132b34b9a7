Partial Class mdiCompany
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiCompany))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.cmdConfig = New System.Windows.Forms.Button
        Me.CmdPrint = New System.Windows.Forms.Button
        Me.fraId = New System.Windows.Forms.GroupBox
        Me.picexp = New System.Windows.Forms.PictureBox
        Me.lblCode = New System.Windows.Forms.Label
        Me.lblCodeValue = New System.Windows.Forms.Label
        Me.frmCalendar = New System.Windows.Forms.GroupBox
        Me.GComboWea = New GXCombo.GCombo
        Me.GComboAct = New GXCombo.GCombo
        Me.lblCalAct = New System.Windows.Forms.Label
        Me.lblCalWea = New System.Windows.Forms.Label
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.SSTab1 = New System.Windows.Forms.TabControl
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.lblFormat = New System.Windows.Forms.Label
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.cmdSearch = New System.Windows.Forms.Button
        Me.mskLabel = New GXMask.GMask
        Me.mskRefExt = New GXMask.GMask
        Me.mskAct = New GXMask.GMask
        Me.mskCapital = New GXMask.GMask
        Me.mskStatut = New GXMask.GMask
        Me.mskTaxID = New GXMask.GMask
        Me.lblTaxID = New System.Windows.Forms.Label
        Me.lblLogo = New System.Windows.Forms.Label
        Me.lblStatut = New System.Windows.Forms.Label
        Me.lblCapital = New System.Windows.Forms.Label
        Me.lblAct = New System.Windows.Forms.Label
        Me.lblRefExt = New System.Windows.Forms.Label
        Me.lblLabel = New System.Windows.Forms.Label
        Me.cmdNamesManager = New System.Windows.Forms.Button
        Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage
        Me.GComboEndValidityList = New GXCombo.GCombo
        Me.lblEndValidityList = New System.Windows.Forms.Label
        Me.cmbB2BOrderBy = New System.Windows.Forms.ComboBox
        Me.cmbSecondCurrency = New GXComboBox.GComboBox
        Me.lblB2BOrderBy = New System.Windows.Forms.Label
        Me.lblSecondCurrency = New System.Windows.Forms.Label
        Me.fraCancel = New System.Windows.Forms.GroupBox
        Me.fraCancelMoreInfo = New System.Windows.Forms.Panel
        Me._optAutomaticMoreInfoCancel_0 = New System.Windows.Forms.RadioButton
        Me._optAutomaticMoreInfoCancel_1 = New System.Windows.Forms.RadioButton
        Me.lblCancelMoreInfo = New System.Windows.Forms.Label
        Me.chkUseTax = New System.Windows.Forms.CheckBox
        Me.GComboPriceGroup = New GXCombo.GCombo
        Me.GComboDay = New GXCombo.GCombo
        Me.lblCalDay = New System.Windows.Forms.Label
        Me.lblGroup = New System.Windows.Forms.Label
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage
        Me.frmAd = New System.Windows.Forms.GroupBox
        Me.mskAd1 = New GXMask.GMask
        Me.mskAd2 = New GXMask.GMask
        Me.mskAd3 = New GXMask.GMask
        Me.mskPost = New GXMask.GMask
        Me.mskTown = New GXMask.GMask
        Me.mskCountry = New GXMask.GMask
        Me.lblCountry = New System.Windows.Forms.Label
        Me.lblTown = New System.Windows.Forms.Label
        Me.lblPost = New System.Windows.Forms.Label
        Me.mskTel = New GXMask.GMask
        Me.mskFax = New GXMask.GMask
        Me.mskContactName = New GXMask.GMask
        Me.lblTel = New System.Windows.Forms.Label
        Me.lblFax = New System.Windows.Forms.Label
        Me.lblContactName = New System.Windows.Forms.Label
        Me._SSTab1_TabPage3 = New System.Windows.Forms.TabPage
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel
        Me.lblIBANList = New System.Windows.Forms.Label
        Me.ListFrom = New System.Windows.Forms.ListBox
        Me.TDBGridIBAN = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.lblIBANCompany = New System.Windows.Forms.Label
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel
        Me.CmdAdd = New System.Windows.Forms.Button
        Me.CmdRemove = New System.Windows.Forms.Button
        Me._SSTab1_TabPage4 = New System.Windows.Forms.TabPage
        Me.MskCDK_WithOrder = New GXMask.GMask
        Me.mskCashDeskLimit = New GXMask.GMask
        Me.LblCDK_WithOrder = New System.Windows.Forms.Label
        Me.optCashDeskLimit = New System.Windows.Forms.RadioButton
        Me.optWithDongle = New System.Windows.Forms.RadioButton
        Me.TV1 = New AxMSComctlLib.AxTreeView
        Me._SSTab1_TabPage5 = New System.Windows.Forms.TabPage
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel
        Me.fraExplLink = New System.Windows.Forms.GroupBox
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel
        Me.CmdAddExpLink = New System.Windows.Forms.Button
        Me.cmdDelExpLink = New System.Windows.Forms.Button
        Me.lstExplIn = New System.Windows.Forms.ListBox
        Me.lstExplOut = New System.Windows.Forms.ListBox
        Me.lblExplOut = New System.Windows.Forms.Label
        Me.LblExplIn = New System.Windows.Forms.Label
        Me.FraCompLink = New System.Windows.Forms.GroupBox
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.cmdAddCompLink = New System.Windows.Forms.Button
        Me.cmdDelCompLink = New System.Windows.Forms.Button
        Me.lstConfOut = New System.Windows.Forms.ListBox
        Me.lstConfIn = New System.Windows.Forms.ListBox
        Me.lblIn = New System.Windows.Forms.Label
        Me.lblOut = New System.Windows.Forms.Label
        Me._SSTab1_TabPage6 = New System.Windows.Forms.TabPage
        Me.fraAddReport = New System.Windows.Forms.GroupBox
        Me.lblAddReport = New System.Windows.Forms.Label
        Me.cmbAddReport = New GXComboBox.GComboBox
        Me.fraTermBook = New System.Windows.Forms.GroupBox
        Me.cmbTermBook = New GXComboBox.GComboBox
        Me.lblTermBook = New System.Windows.Forms.Label
        Me.fraFreeBook = New System.Windows.Forms.GroupBox
        Me.cmbFreeBookInfo2 = New GXComboBox.GComboBox
        Me.cmbFreeBookInfo1 = New GXComboBox.GComboBox
        Me.cmbFreeBookSaleDiscount = New GXComboBox.GComboBox
        Me.lblFreeBookSaleDiscount = New System.Windows.Forms.Label
        Me.lblFreeBookInfo1 = New System.Windows.Forms.Label
        Me.lblFreeBookInfo2 = New System.Windows.Forms.Label
        Me._SSTab1_TabPage7 = New System.Windows.Forms.TabPage
        Me.grpServer = New System.Windows.Forms.GroupBox
        Me.chkSSL = New System.Windows.Forms.CheckBox
        Me.mskMail = New GXMask.GMask
        Me.lblMail = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtLogin = New System.Windows.Forms.TextBox
        Me.txtServerPort = New System.Windows.Forms.TextBox
        Me.txtServerName = New System.Windows.Forms.TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.lblLogin = New System.Windows.Forms.Label
        Me.lblServerPort = New System.Windows.Forms.Label
        Me.lblServerName = New System.Windows.Forms.Label
        Me._SSTab1_TabPage8 = New System.Windows.Forms.TabPage
        Me.lblReceiptSecondLanguage = New System.Windows.Forms.Label
        Me.TableLayoutPanel8 = New System.Windows.Forms.TableLayoutPanel
        Me.lblReceiptFooter = New System.Windows.Forms.Label
        Me.cmdFont = New System.Windows.Forms.Button
        Me.lblEmailBody = New System.Windows.Forms.Label
        Me.txtReceiptEmailBody = New System.Windows.Forms.TextBox
        Me.txtReceiptFooter = New System.Windows.Forms.TextBox
        Me.cmbLanguages = New System.Windows.Forms.ComboBox
        Me.chkMultilingual = New System.Windows.Forms.CheckBox
        Me.mskCom = New System.Windows.Forms.TextBox
        Me.lblCom = New System.Windows.Forms.Label
        Me.TabPageFtp = New System.Windows.Forms.TabPage
        Me.panelFtp = New System.Windows.Forms.Panel
        Me.lblFtpHost = New System.Windows.Forms.Label
        Me.txtFtpPassword = New System.Windows.Forms.TextBox
        Me.txtFtpHost = New System.Windows.Forms.TextBox
        Me.txtFtpUser = New System.Windows.Forms.TextBox
        Me.lblFtpUser = New System.Windows.Forms.Label
        Me.lblFtpPassword = New System.Windows.Forms.Label
        Me.chkFtpEnabled = New System.Windows.Forms.CheckBox
        Me.panelValidationButtons = New System.Windows.Forms.FlowLayoutPanel
        Me.ImageList1 = New AxMSComctlLib.AxImageList
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.fraId.SuspendLayout()
        CType(Me.picexp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmCalendar.SuspendLayout()
        CType(Me.GComboWea, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboAct, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskRefExt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskAct, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskCapital, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskStatut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskTaxID, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage2.SuspendLayout()
        CType(Me.GComboEndValidityList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbSecondCurrency, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraCancel.SuspendLayout()
        Me.fraCancelMoreInfo.SuspendLayout()
        CType(Me.GComboPriceGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboDay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage1.SuspendLayout()
        Me.frmAd.SuspendLayout()
        CType(Me.mskAd1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskAd2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskAd3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskPost, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskTown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskCountry, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskTel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskFax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskContactName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage3.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        CType(Me.TDBGridIBAN, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel7.SuspendLayout()
        Me._SSTab1_TabPage4.SuspendLayout()
        CType(Me.MskCDK_WithOrder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskCashDeskLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TV1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage5.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.fraExplLink.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.FraCompLink.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me._SSTab1_TabPage6.SuspendLayout()
        Me.fraAddReport.SuspendLayout()
        CType(Me.cmbAddReport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraTermBook.SuspendLayout()
        CType(Me.cmbTermBook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraFreeBook.SuspendLayout()
        CType(Me.cmbFreeBookInfo2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbFreeBookInfo1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbFreeBookSaleDiscount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage7.SuspendLayout()
        Me.grpServer.SuspendLayout()
        CType(Me.mskMail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage8.SuspendLayout()
        Me.TableLayoutPanel8.SuspendLayout()
        Me.TabPageFtp.SuspendLayout()
        Me.panelFtp.SuspendLayout()
        Me.panelValidationButtons.SuspendLayout()
        CType(Me.ImageList1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdConfig
        '
        Me.cmdConfig.BackColor = System.Drawing.SystemColors.Control
        Me.cmdConfig.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdConfig.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConfig.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdConfig.Location = New System.Drawing.Point(481, 3)
        Me.cmdConfig.Name = "cmdConfig"
        Me.cmdConfig.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdConfig.Size = New System.Drawing.Size(80, 27)
        Me.cmdConfig.TabIndex = 4
        Me.cmdConfig.Text = "&Configurer"
        Me.cmdConfig.UseVisualStyleBackColor = True
        '
        'CmdPrint
        '
        Me.CmdPrint.BackColor = System.Drawing.SystemColors.Control
        Me.CmdPrint.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdPrint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdPrint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdPrint.Location = New System.Drawing.Point(395, 3)
        Me.CmdPrint.Name = "CmdPrint"
        Me.CmdPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdPrint.Size = New System.Drawing.Size(80, 27)
        Me.CmdPrint.TabIndex = 3
        Me.CmdPrint.Text = "&Imprimer"
        Me.CmdPrint.UseVisualStyleBackColor = True
        '
        'fraId
        '
        Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraId.BackColor = System.Drawing.SystemColors.Control
        Me.fraId.Controls.Add(Me.picexp)
        Me.fraId.Controls.Add(Me.lblCode)
        Me.fraId.Controls.Add(Me.lblCodeValue)
        Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraId.Location = New System.Drawing.Point(4, -1)
        Me.fraId.Name = "fraId"
        Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraId.Size = New System.Drawing.Size(1173, 52)
        Me.fraId.TabIndex = 0
        Me.fraId.TabStop = False
        Me.fraId.Text = "Identification"
        Me.fraId.UseCompatibleTextRendering = True
        '
        'picexp
        '
        Me.picexp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picexp.Cursor = System.Windows.Forms.Cursors.Default
        Me.picexp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picexp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picexp.Image = CType(resources.GetObject("picexp.Image"), System.Drawing.Image)
        Me.picexp.Location = New System.Drawing.Point(1133, 14)
        Me.picexp.Name = "picexp"
        Me.picexp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picexp.Size = New System.Drawing.Size(33, 33)
        Me.picexp.TabIndex = 41
        Me.picexp.TabStop = False
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCode.Location = New System.Drawing.Point(15, 22)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCode.Size = New System.Drawing.Size(46, 16)
        Me.lblCode.TabIndex = 43
        Me.lblCode.Text = "Code :"
        '
        'lblCodeValue
        '
        Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCodeValue.Location = New System.Drawing.Point(116, 22)
        Me.lblCodeValue.Name = "lblCodeValue"
        Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodeValue.Size = New System.Drawing.Size(81, 25)
        Me.lblCodeValue.TabIndex = 42
        Me.lblCodeValue.Text = "Label2"
        '
        'frmCalendar
        '
        Me.frmCalendar.BackColor = System.Drawing.SystemColors.Control
        Me.frmCalendar.Controls.Add(Me.GComboWea)
        Me.frmCalendar.Controls.Add(Me.GComboAct)
        Me.frmCalendar.Controls.Add(Me.lblCalAct)
        Me.frmCalendar.Controls.Add(Me.lblCalWea)
        Me.frmCalendar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmCalendar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmCalendar.Location = New System.Drawing.Point(660, 163)
        Me.frmCalendar.Name = "frmCalendar"
        Me.frmCalendar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmCalendar.Size = New System.Drawing.Size(88, 23)
        Me.frmCalendar.TabIndex = 45
        Me.frmCalendar.TabStop = False
        Me.frmCalendar.Text = "frmCalendar"
        Me.frmCalendar.Visible = False
        '
        'GComboWea
        '
        Me.GComboWea.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboWea.BoundColumn = Nothing
        Me.GComboWea.BoundText = ""
        Me.GComboWea.DSN = Nothing
        Me.GComboWea.FontSize = CType(10, Short)
        Me.GComboWea.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboWea.GEnabled = True
        Me.GComboWea.ListField = Nothing
        Me.GComboWea.Location = New System.Drawing.Point(169, 24)
        Me.GComboWea.Mask = Nothing
        Me.GComboWea.MaxLength = CType(0, Short)
        Me.GComboWea.Name = "GComboWea"
        Me.GComboWea.SelectedIndex = -1
        Me.GComboWea.Size = New System.Drawing.Size(396, 30)
        Me.GComboWea.SQL = Nothing
        Me.GComboWea.TabIndex = 50
        Me.GComboWea.Tabul = True
        Me.GComboWea.TextProportion = 0.16
        Me.GComboWea.UpperLower = True
        Me.GComboWea.VisibleText = True
        '
        'GComboAct
        '
        Me.GComboAct.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboAct.BoundColumn = Nothing
        Me.GComboAct.BoundText = ""
        Me.GComboAct.DSN = Nothing
        Me.GComboAct.FontSize = CType(10, Short)
        Me.GComboAct.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboAct.GEnabled = True
        Me.GComboAct.ListField = Nothing
        Me.GComboAct.Location = New System.Drawing.Point(219, 93)
        Me.GComboAct.Mask = Nothing
        Me.GComboAct.MaxLength = CType(0, Short)
        Me.GComboAct.Name = "GComboAct"
        Me.GComboAct.SelectedIndex = -1
        Me.GComboAct.Size = New System.Drawing.Size(396, 30)
        Me.GComboAct.SQL = Nothing
        Me.GComboAct.TabIndex = 52
        Me.GComboAct.Tabul = True
        Me.GComboAct.TextProportion = 0.16
        Me.GComboAct.UpperLower = True
        Me.GComboAct.Visible = False
        Me.GComboAct.VisibleText = True
        '
        'lblCalAct
        '
        Me.lblCalAct.AutoSize = True
        Me.lblCalAct.BackColor = System.Drawing.SystemColors.Control
        Me.lblCalAct.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCalAct.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalAct.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCalAct.Location = New System.Drawing.Point(61, 102)
        Me.lblCalAct.Name = "lblCalAct"
        Me.lblCalAct.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCalAct.Size = New System.Drawing.Size(53, 16)
        Me.lblCalAct.TabIndex = 53
        Me.lblCalAct.Text = "&Libellé :"
        Me.lblCalAct.Visible = False
        '
        'lblCalWea
        '
        Me.lblCalWea.AutoSize = True
        Me.lblCalWea.BackColor = System.Drawing.SystemColors.Control
        Me.lblCalWea.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCalWea.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalWea.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCalWea.Location = New System.Drawing.Point(22, 27)
        Me.lblCalWea.Name = "lblCalWea"
        Me.lblCalWea.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCalWea.Size = New System.Drawing.Size(74, 16)
        Me.lblCalWea.TabIndex = 51
        Me.lblCalWea.Text = "lblCalWea :"
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Enabled = False
        Me.cmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(309, 3)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(80, 27)
        Me.cmdOk.TabIndex = 2
        Me.cmdOk.Text = "&OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(567, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 5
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
        Me.cmdHelp.Location = New System.Drawing.Point(653, 3)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 6
        Me.cmdHelp.Text = "A&ide"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'SSTab1
        '
        Me.SSTab1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage3)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage4)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage5)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage6)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage7)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage8)
        Me.SSTab1.Controls.Add(Me.TabPageFtp)
        Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(4, 58)
        Me.SSTab1.Multiline = True
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 4
        Me.SSTab1.Size = New System.Drawing.Size(1173, 647)
        Me.SSTab1.TabIndex = 1
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.BackColor = System.Drawing.SystemColors.Control
        Me._SSTab1_TabPage0.Controls.Add(Me.cmdDelete)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblFormat)
        Me._SSTab1_TabPage0.Controls.Add(Me.picLogo)
        Me._SSTab1_TabPage0.Controls.Add(Me.cmdSearch)
        Me._SSTab1_TabPage0.Controls.Add(Me.mskLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.mskRefExt)
        Me._SSTab1_TabPage0.Controls.Add(Me.mskAct)
        Me._SSTab1_TabPage0.Controls.Add(Me.mskCapital)
        Me._SSTab1_TabPage0.Controls.Add(Me.mskStatut)
        Me._SSTab1_TabPage0.Controls.Add(Me.mskTaxID)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblTaxID)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblLogo)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblStatut)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblCapital)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblAct)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblRefExt)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.cmdNamesManager)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(1165, 621)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "&Caractéristiques"
        '
        'cmdDelete
        '
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(389, 276)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(80, 25)
        Me.cmdDelete.TabIndex = 52
        Me.cmdDelete.Text = "Effacer"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'lblFormat
        '
        Me.lblFormat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFormat.AutoSize = True
        Me.lblFormat.Location = New System.Drawing.Point(477, 266)
        Me.lblFormat.Name = "lblFormat"
        Me.lblFormat.Size = New System.Drawing.Size(187, 16)
        Me.lblFormat.TabIndex = 51
        Me.lblFormat.Text = "(taille : 175x32, format : .bmp)"
        '
        'picLogo
        '
        Me.picLogo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picLogo.Location = New System.Drawing.Point(197, 258)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(175, 32)
        Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picLogo.TabIndex = 50
        Me.picLogo.TabStop = False
        '
        'cmdSearch
        '
        Me.cmdSearch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSearch.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSearch.Location = New System.Drawing.Point(389, 250)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSearch.Size = New System.Drawing.Size(80, 25)
        Me.cmdSearch.TabIndex = 49
        Me.cmdSearch.Text = "Parcourir"
        Me.cmdSearch.UseVisualStyleBackColor = True
        '
        'mskLabel
        '
        Me.mskLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskLabel.BackColor = System.Drawing.SystemColors.Window
        Me.mskLabel.BorderStyle = CType(1, Short)
        Me.mskLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskLabel.FontBold = False
        Me.mskLabel.FontSize = CType(10, Short)
        Me.mskLabel.GEnabled = True
        Me.mskLabel.Location = New System.Drawing.Point(197, 25)
        Me.mskLabel.Mask = Nothing
        Me.mskLabel.MaxLength = CType(32, Short)
        Me.mskLabel.Name = "mskLabel"
        Me.mskLabel.PasswordChar = ""
        Me.mskLabel.PromptInclude = False
        Me.mskLabel.Size = New System.Drawing.Size(908, 23)
        Me.mskLabel.TabIndex = 1
        Me.mskLabel.UpperLower = True
        '
        'mskRefExt
        '
        Me.mskRefExt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskRefExt.BackColor = System.Drawing.SystemColors.Window
        Me.mskRefExt.BorderStyle = CType(1, Short)
        Me.mskRefExt.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskRefExt.FontBold = False
        Me.mskRefExt.FontSize = CType(10, Short)
        Me.mskRefExt.GEnabled = True
        Me.mskRefExt.Location = New System.Drawing.Point(197, 71)
        Me.mskRefExt.Mask = Nothing
        Me.mskRefExt.MaxLength = CType(32, Short)
        Me.mskRefExt.Name = "mskRefExt"
        Me.mskRefExt.PasswordChar = ""
        Me.mskRefExt.PromptInclude = False
        Me.mskRefExt.Size = New System.Drawing.Size(908, 23)
        Me.mskRefExt.TabIndex = 3
        Me.mskRefExt.UpperLower = True
        '
        'mskAct
        '
        Me.mskAct.BackColor = System.Drawing.SystemColors.Window
        Me.mskAct.BorderStyle = CType(1, Short)
        Me.mskAct.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskAct.FontBold = False
        Me.mskAct.FontSize = CType(10, Short)
        Me.mskAct.GEnabled = True
        Me.mskAct.Location = New System.Drawing.Point(197, 114)
        Me.mskAct.Mask = Nothing
        Me.mskAct.MaxLength = CType(8, Short)
        Me.mskAct.Name = "mskAct"
        Me.mskAct.PasswordChar = ""
        Me.mskAct.PromptInclude = False
        Me.mskAct.Size = New System.Drawing.Size(142, 23)
        Me.mskAct.TabIndex = 5
        Me.mskAct.UpperLower = True
        '
        'mskCapital
        '
        Me.mskCapital.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskCapital.BackColor = System.Drawing.SystemColors.Window
        Me.mskCapital.BorderStyle = CType(1, Short)
        Me.mskCapital.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskCapital.FontBold = False
        Me.mskCapital.FontSize = CType(10, Short)
        Me.mskCapital.GEnabled = True
        Me.mskCapital.Location = New System.Drawing.Point(197, 207)
        Me.mskCapital.Mask = Nothing
        Me.mskCapital.MaxLength = CType(32, Short)
        Me.mskCapital.Name = "mskCapital"
        Me.mskCapital.PasswordChar = ""
        Me.mskCapital.PromptInclude = False
        Me.mskCapital.Size = New System.Drawing.Size(908, 23)
        Me.mskCapital.TabIndex = 11
        Me.mskCapital.UpperLower = True
        '
        'mskStatut
        '
        Me.mskStatut.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskStatut.BackColor = System.Drawing.SystemColors.Window
        Me.mskStatut.BorderStyle = CType(1, Short)
        Me.mskStatut.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskStatut.FontBold = False
        Me.mskStatut.FontSize = CType(10, Short)
        Me.mskStatut.GEnabled = True
        Me.mskStatut.Location = New System.Drawing.Point(497, 114)
        Me.mskStatut.Mask = Nothing
        Me.mskStatut.MaxLength = CType(5, Short)
        Me.mskStatut.Name = "mskStatut"
        Me.mskStatut.PasswordChar = ""
        Me.mskStatut.PromptInclude = False
        Me.mskStatut.Size = New System.Drawing.Size(609, 23)
        Me.mskStatut.TabIndex = 7
        Me.mskStatut.UpperLower = True
        '
        'mskTaxID
        '
        Me.mskTaxID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskTaxID.BackColor = System.Drawing.SystemColors.Window
        Me.mskTaxID.BorderStyle = CType(1, Short)
        Me.mskTaxID.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskTaxID.FontBold = False
        Me.mskTaxID.FontSize = CType(10, Short)
        Me.mskTaxID.GEnabled = True
        Me.mskTaxID.Location = New System.Drawing.Point(197, 160)
        Me.mskTaxID.Mask = Nothing
        Me.mskTaxID.MaxLength = CType(32, Short)
        Me.mskTaxID.Name = "mskTaxID"
        Me.mskTaxID.PasswordChar = ""
        Me.mskTaxID.PromptInclude = False
        Me.mskTaxID.Size = New System.Drawing.Size(908, 23)
        Me.mskTaxID.TabIndex = 9
        Me.mskTaxID.UpperLower = True
        '
        'lblTaxID
        '
        Me.lblTaxID.AutoSize = True
        Me.lblTaxID.BackColor = System.Drawing.SystemColors.Control
        Me.lblTaxID.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTaxID.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTaxID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTaxID.Location = New System.Drawing.Point(11, 163)
        Me.lblTaxID.Name = "lblTaxID"
        Me.lblTaxID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTaxID.Size = New System.Drawing.Size(179, 16)
        Me.lblTaxID.TabIndex = 8
        Me.lblTaxID.Text = "N° d'dentification à la T.V.A. :"
        '
        'lblLogo
        '
        Me.lblLogo.AutoSize = True
        Me.lblLogo.BackColor = System.Drawing.SystemColors.Control
        Me.lblLogo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLogo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLogo.Location = New System.Drawing.Point(11, 266)
        Me.lblLogo.Name = "lblLogo"
        Me.lblLogo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLogo.Size = New System.Drawing.Size(53, 16)
        Me.lblLogo.TabIndex = 47
        Me.lblLogo.Text = "&Libellé :"
        '
        'lblStatut
        '
        Me.lblStatut.AutoSize = True
        Me.lblStatut.BackColor = System.Drawing.SystemColors.Control
        Me.lblStatut.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStatut.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatut.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStatut.Location = New System.Drawing.Point(380, 117)
        Me.lblStatut.Name = "lblStatut"
        Me.lblStatut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStatut.Size = New System.Drawing.Size(105, 16)
        Me.lblStatut.TabIndex = 6
        Me.lblStatut.Text = "Statut juridique :"
        '
        'lblCapital
        '
        Me.lblCapital.AutoSize = True
        Me.lblCapital.BackColor = System.Drawing.SystemColors.Control
        Me.lblCapital.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCapital.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCapital.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCapital.Location = New System.Drawing.Point(11, 210)
        Me.lblCapital.Name = "lblCapital"
        Me.lblCapital.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCapital.Size = New System.Drawing.Size(53, 16)
        Me.lblCapital.TabIndex = 10
        Me.lblCapital.Text = "&Libellé :"
        '
        'lblAct
        '
        Me.lblAct.AutoSize = True
        Me.lblAct.BackColor = System.Drawing.SystemColors.Control
        Me.lblAct.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAct.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAct.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAct.Location = New System.Drawing.Point(11, 117)
        Me.lblAct.Name = "lblAct"
        Me.lblAct.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAct.Size = New System.Drawing.Size(79, 16)
        Me.lblAct.TabIndex = 4
        Me.lblAct.Text = "code activité"
        '
        'lblRefExt
        '
        Me.lblRefExt.AutoSize = True
        Me.lblRefExt.BackColor = System.Drawing.SystemColors.Control
        Me.lblRefExt.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRefExt.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRefExt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRefExt.Location = New System.Drawing.Point(11, 74)
        Me.lblRefExt.Name = "lblRefExt"
        Me.lblRefExt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRefExt.Size = New System.Drawing.Size(76, 16)
        Me.lblRefExt.TabIndex = 2
        Me.lblRefExt.Text = "ref externe:"
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel.Location = New System.Drawing.Point(11, 28)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel.Size = New System.Drawing.Size(53, 16)
        Me.lblLabel.TabIndex = 0
        Me.lblLabel.Text = "&Libellé :"
        '
        'cmdNamesManager
        '
        Me.cmdNamesManager.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNamesManager.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNamesManager.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNamesManager.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNamesManager.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNamesManager.Image = CType(resources.GetObject("cmdNamesManager.Image"), System.Drawing.Image)
        Me.cmdNamesManager.Location = New System.Drawing.Point(1112, 24)
        Me.cmdNamesManager.Name = "cmdNamesManager"
        Me.cmdNamesManager.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNamesManager.Size = New System.Drawing.Size(25, 25)
        Me.cmdNamesManager.TabIndex = 44
        Me.cmdNamesManager.TabStop = False
        Me.cmdNamesManager.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdNamesManager.UseVisualStyleBackColor = True
        '
        '_SSTab1_TabPage2
        '
        Me._SSTab1_TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me._SSTab1_TabPage2.Controls.Add(Me.GComboEndValidityList)
        Me._SSTab1_TabPage2.Controls.Add(Me.lblEndValidityList)
        Me._SSTab1_TabPage2.Controls.Add(Me.cmbB2BOrderBy)
        Me._SSTab1_TabPage2.Controls.Add(Me.cmbSecondCurrency)
        Me._SSTab1_TabPage2.Controls.Add(Me.lblB2BOrderBy)
        Me._SSTab1_TabPage2.Controls.Add(Me.lblSecondCurrency)
        Me._SSTab1_TabPage2.Controls.Add(Me.fraCancel)
        Me._SSTab1_TabPage2.Controls.Add(Me.chkUseTax)
        Me._SSTab1_TabPage2.Controls.Add(Me.GComboPriceGroup)
        Me._SSTab1_TabPage2.Controls.Add(Me.GComboDay)
        Me._SSTab1_TabPage2.Controls.Add(Me.lblCalDay)
        Me._SSTab1_TabPage2.Controls.Add(Me.lblGroup)
        Me._SSTab1_TabPage2.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
        Me._SSTab1_TabPage2.Size = New System.Drawing.Size(1165, 621)
        Me._SSTab1_TabPage2.TabIndex = 2
        Me._SSTab1_TabPage2.Text = "TABSale"
        '
        'GComboEndValidityList
        '
        Me.GComboEndValidityList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboEndValidityList.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboEndValidityList.BoundColumn = Nothing
        Me.GComboEndValidityList.BoundText = ""
        Me.GComboEndValidityList.DSN = Nothing
        Me.GComboEndValidityList.FontSize = CType(10, Short)
        Me.GComboEndValidityList.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboEndValidityList.GEnabled = True
        Me.GComboEndValidityList.ListField = Nothing
        Me.GComboEndValidityList.Location = New System.Drawing.Point(207, 182)
        Me.GComboEndValidityList.Mask = Nothing
        Me.GComboEndValidityList.MaxLength = CType(0, Short)
        Me.GComboEndValidityList.Name = "GComboEndValidityList"
        Me.GComboEndValidityList.SelectedIndex = -1
        Me.GComboEndValidityList.Size = New System.Drawing.Size(909, 24)
        Me.GComboEndValidityList.SQL = Nothing
        Me.GComboEndValidityList.TabIndex = 53
        Me.GComboEndValidityList.Tabul = True
        Me.GComboEndValidityList.TextProportion = 0.16
        Me.GComboEndValidityList.UpperLower = False
        Me.GComboEndValidityList.VisibleText = True
        '
        'lblEndValidityList
        '
        Me.lblEndValidityList.AutoSize = True
        Me.lblEndValidityList.BackColor = System.Drawing.SystemColors.Control
        Me.lblEndValidityList.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEndValidityList.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndValidityList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEndValidityList.Location = New System.Drawing.Point(16, 186)
        Me.lblEndValidityList.Name = "lblEndValidityList"
        Me.lblEndValidityList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEndValidityList.Size = New System.Drawing.Size(141, 16)
        Me.lblEndValidityList.TabIndex = 52
        Me.lblEndValidityList.Text = "Liste de fin de validité :"
        '
        'cmbB2BOrderBy
        '
        Me.cmbB2BOrderBy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbB2BOrderBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbB2BOrderBy.FormattingEnabled = True
        Me.cmbB2BOrderBy.Location = New System.Drawing.Point(207, 182)
        Me.cmbB2BOrderBy.Name = "cmbB2BOrderBy"
        Me.cmbB2BOrderBy.Size = New System.Drawing.Size(909, 24)
        Me.cmbB2BOrderBy.TabIndex = 51
        '
        'cmbSecondCurrency
        '
        Me.cmbSecondCurrency.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSecondCurrency.BackColor = System.Drawing.SystemColors.Window
        Me.cmbSecondCurrency.FontSize = CType(10, Short)
        Me.cmbSecondCurrency.GEnabled = True
        Me.cmbSecondCurrency.Location = New System.Drawing.Point(207, 131)
        Me.cmbSecondCurrency.Mask = Nothing
        Me.cmbSecondCurrency.MaxLength = CType(0, Short)
        Me.cmbSecondCurrency.Name = "cmbSecondCurrency"
        Me.cmbSecondCurrency.SelectedIndex = -1
        Me.cmbSecondCurrency.SelectedItem = Nothing
        Me.cmbSecondCurrency.Size = New System.Drawing.Size(909, 24)
        Me.cmbSecondCurrency.TabIndex = 50
        Me.cmbSecondCurrency.Tabul = True
        Me.cmbSecondCurrency.TextProportion = 0.16
        Me.cmbSecondCurrency.UpperLower = True
        Me.cmbSecondCurrency.VisibleText = False
        '
        'lblB2BOrderBy
        '
        Me.lblB2BOrderBy.AutoSize = True
        Me.lblB2BOrderBy.BackColor = System.Drawing.SystemColors.Control
        Me.lblB2BOrderBy.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblB2BOrderBy.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblB2BOrderBy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblB2BOrderBy.Location = New System.Drawing.Point(16, 186)
        Me.lblB2BOrderBy.Name = "lblB2BOrderBy"
        Me.lblB2BOrderBy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblB2BOrderBy.Size = New System.Drawing.Size(97, 16)
        Me.lblB2BOrderBy.TabIndex = 49
        Me.lblB2BOrderBy.Text = "lblB2BOrderBy :"
        '
        'lblSecondCurrency
        '
        Me.lblSecondCurrency.AutoSize = True
        Me.lblSecondCurrency.BackColor = System.Drawing.SystemColors.Control
        Me.lblSecondCurrency.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSecondCurrency.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSecondCurrency.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSecondCurrency.Location = New System.Drawing.Point(16, 135)
        Me.lblSecondCurrency.Name = "lblSecondCurrency"
        Me.lblSecondCurrency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSecondCurrency.Size = New System.Drawing.Size(123, 16)
        Me.lblSecondCurrency.TabIndex = 49
        Me.lblSecondCurrency.Text = "lblSecondCurrency :"
        '
        'fraCancel
        '
        Me.fraCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraCancel.Controls.Add(Me.fraCancelMoreInfo)
        Me.fraCancel.Location = New System.Drawing.Point(19, 266)
        Me.fraCancel.Name = "fraCancel"
        Me.fraCancel.Size = New System.Drawing.Size(1097, 137)
        Me.fraCancel.TabIndex = 48
        Me.fraCancel.TabStop = False
        Me.fraCancel.Text = "fraCancel"
        '
        'fraCancelMoreInfo
        '
        Me.fraCancelMoreInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraCancelMoreInfo.BackColor = System.Drawing.SystemColors.Control
        Me.fraCancelMoreInfo.Controls.Add(Me._optAutomaticMoreInfoCancel_0)
        Me.fraCancelMoreInfo.Controls.Add(Me._optAutomaticMoreInfoCancel_1)
        Me.fraCancelMoreInfo.Controls.Add(Me.lblCancelMoreInfo)
        Me.fraCancelMoreInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraCancelMoreInfo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCancelMoreInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraCancelMoreInfo.Location = New System.Drawing.Point(14, 19)
        Me.fraCancelMoreInfo.Name = "fraCancelMoreInfo"
        Me.fraCancelMoreInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCancelMoreInfo.Size = New System.Drawing.Size(1077, 112)
        Me.fraCancelMoreInfo.TabIndex = 47
        Me.fraCancelMoreInfo.Text = "Frame1"
        '
        '_optAutomaticMoreInfoCancel_0
        '
        Me._optAutomaticMoreInfoCancel_0.BackColor = System.Drawing.SystemColors.Control
        Me._optAutomaticMoreInfoCancel_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAutomaticMoreInfoCancel_0.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAutomaticMoreInfoCancel_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optAutomaticMoreInfoCancel_0.Location = New System.Drawing.Point(4, 32)
        Me._optAutomaticMoreInfoCancel_0.Name = "_optAutomaticMoreInfoCancel_0"
        Me._optAutomaticMoreInfoCancel_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAutomaticMoreInfoCancel_0.Size = New System.Drawing.Size(267, 20)
        Me._optAutomaticMoreInfoCancel_0.TabIndex = 38
        Me._optAutomaticMoreInfoCancel_0.TabStop = True
        Me._optAutomaticMoreInfoCancel_0.Text = "_optAutomaticMoreInfoCancel_0"
        Me._optAutomaticMoreInfoCancel_0.UseVisualStyleBackColor = False
        '
        '_optAutomaticMoreInfoCancel_1
        '
        Me._optAutomaticMoreInfoCancel_1.BackColor = System.Drawing.SystemColors.Control
        Me._optAutomaticMoreInfoCancel_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optAutomaticMoreInfoCancel_1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optAutomaticMoreInfoCancel_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optAutomaticMoreInfoCancel_1.Location = New System.Drawing.Point(4, 61)
        Me._optAutomaticMoreInfoCancel_1.Name = "_optAutomaticMoreInfoCancel_1"
        Me._optAutomaticMoreInfoCancel_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optAutomaticMoreInfoCancel_1.Size = New System.Drawing.Size(307, 22)
        Me._optAutomaticMoreInfoCancel_1.TabIndex = 37
        Me._optAutomaticMoreInfoCancel_1.TabStop = True
        Me._optAutomaticMoreInfoCancel_1.Text = "_optAutomaticMoreInfoCancel_1"
        Me._optAutomaticMoreInfoCancel_1.UseVisualStyleBackColor = False
        '
        'lblCancelMoreInfo
        '
        Me.lblCancelMoreInfo.AutoSize = True
        Me.lblCancelMoreInfo.BackColor = System.Drawing.SystemColors.Control
        Me.lblCancelMoreInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCancelMoreInfo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCancelMoreInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCancelMoreInfo.Location = New System.Drawing.Point(3, 6)
        Me.lblCancelMoreInfo.Name = "lblCancelMoreInfo"
        Me.lblCancelMoreInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCancelMoreInfo.Size = New System.Drawing.Size(119, 16)
        Me.lblCancelMoreInfo.TabIndex = 39
        Me.lblCancelMoreInfo.Text = "lblCancelMoreInfo :"
        '
        'chkUseTax
        '
        Me.chkUseTax.AutoSize = True
        Me.chkUseTax.Location = New System.Drawing.Point(207, 228)
        Me.chkUseTax.Name = "chkUseTax"
        Me.chkUseTax.Size = New System.Drawing.Size(88, 20)
        Me.chkUseTax.TabIndex = 46
        Me.chkUseTax.Text = "chkUseTax"
        Me.chkUseTax.UseVisualStyleBackColor = True
        '
        'GComboPriceGroup
        '
        Me.GComboPriceGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboPriceGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboPriceGroup.BoundColumn = Nothing
        Me.GComboPriceGroup.BoundText = ""
        Me.GComboPriceGroup.DSN = Nothing
        Me.GComboPriceGroup.FontSize = CType(10, Short)
        Me.GComboPriceGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboPriceGroup.GEnabled = True
        Me.GComboPriceGroup.ListField = Nothing
        Me.GComboPriceGroup.Location = New System.Drawing.Point(207, 34)
        Me.GComboPriceGroup.Mask = Nothing
        Me.GComboPriceGroup.MaxLength = CType(0, Short)
        Me.GComboPriceGroup.Name = "GComboPriceGroup"
        Me.GComboPriceGroup.SelectedIndex = -1
        Me.GComboPriceGroup.Size = New System.Drawing.Size(909, 24)
        Me.GComboPriceGroup.SQL = Nothing
        Me.GComboPriceGroup.TabIndex = 31
        Me.GComboPriceGroup.Tabul = True
        Me.GComboPriceGroup.TextProportion = 0.16
        Me.GComboPriceGroup.UpperLower = False
        Me.GComboPriceGroup.VisibleText = True
        '
        'GComboDay
        '
        Me.GComboDay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboDay.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboDay.BoundColumn = Nothing
        Me.GComboDay.BoundText = ""
        Me.GComboDay.DSN = Nothing
        Me.GComboDay.FontSize = CType(10, Short)
        Me.GComboDay.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboDay.GEnabled = True
        Me.GComboDay.ListField = Nothing
        Me.GComboDay.Location = New System.Drawing.Point(207, 81)
        Me.GComboDay.Mask = Nothing
        Me.GComboDay.MaxLength = CType(0, Short)
        Me.GComboDay.Name = "GComboDay"
        Me.GComboDay.SelectedIndex = -1
        Me.GComboDay.Size = New System.Drawing.Size(909, 24)
        Me.GComboDay.SQL = Nothing
        Me.GComboDay.TabIndex = 33
        Me.GComboDay.Tabul = True
        Me.GComboDay.TextProportion = 0.16
        Me.GComboDay.UpperLower = False
        Me.GComboDay.VisibleText = True
        '
        'lblCalDay
        '
        Me.lblCalDay.AutoSize = True
        Me.lblCalDay.BackColor = System.Drawing.SystemColors.Control
        Me.lblCalDay.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCalDay.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalDay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCalDay.Location = New System.Drawing.Point(16, 85)
        Me.lblCalDay.Name = "lblCalDay"
        Me.lblCalDay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCalDay.Size = New System.Drawing.Size(69, 16)
        Me.lblCalDay.TabIndex = 32
        Me.lblCalDay.Text = "lblCalDay :"
        '
        'lblGroup
        '
        Me.lblGroup.AutoSize = True
        Me.lblGroup.BackColor = System.Drawing.SystemColors.Control
        Me.lblGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGroup.Location = New System.Drawing.Point(16, 38)
        Me.lblGroup.Name = "lblGroup"
        Me.lblGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGroup.Size = New System.Drawing.Size(64, 16)
        Me.lblGroup.TabIndex = 30
        Me.lblGroup.Text = "lblGroup :"
        '
        '_SSTab1_TabPage1
        '
        Me._SSTab1_TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me._SSTab1_TabPage1.Controls.Add(Me.frmAd)
        Me._SSTab1_TabPage1.Controls.Add(Me.mskTel)
        Me._SSTab1_TabPage1.Controls.Add(Me.mskFax)
        Me._SSTab1_TabPage1.Controls.Add(Me.mskContactName)
        Me._SSTab1_TabPage1.Controls.Add(Me.lblTel)
        Me._SSTab1_TabPage1.Controls.Add(Me.lblFax)
        Me._SSTab1_TabPage1.Controls.Add(Me.lblContactName)
        Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        Me._SSTab1_TabPage1.Size = New System.Drawing.Size(1165, 621)
        Me._SSTab1_TabPage1.TabIndex = 1
        Me._SSTab1_TabPage1.Text = "coord"
        '
        'frmAd
        '
        Me.frmAd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.frmAd.BackColor = System.Drawing.SystemColors.Control
        Me.frmAd.Controls.Add(Me.mskAd1)
        Me.frmAd.Controls.Add(Me.mskAd2)
        Me.frmAd.Controls.Add(Me.mskAd3)
        Me.frmAd.Controls.Add(Me.mskPost)
        Me.frmAd.Controls.Add(Me.mskTown)
        Me.frmAd.Controls.Add(Me.mskCountry)
        Me.frmAd.Controls.Add(Me.lblCountry)
        Me.frmAd.Controls.Add(Me.lblTown)
        Me.frmAd.Controls.Add(Me.lblPost)
        Me.frmAd.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmAd.Location = New System.Drawing.Point(14, 122)
        Me.frmAd.Name = "frmAd"
        Me.frmAd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmAd.Size = New System.Drawing.Size(1138, 321)
        Me.frmAd.TabIndex = 44
        Me.frmAd.TabStop = False
        Me.frmAd.Text = "frmAd"
        Me.frmAd.UseCompatibleTextRendering = True
        '
        'mskAd1
        '
        Me.mskAd1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskAd1.BackColor = System.Drawing.SystemColors.Window
        Me.mskAd1.BorderStyle = CType(1, Short)
        Me.mskAd1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskAd1.FontBold = False
        Me.mskAd1.FontSize = CType(10, Short)
        Me.mskAd1.GEnabled = True
        Me.mskAd1.Location = New System.Drawing.Point(13, 21)
        Me.mskAd1.Mask = Nothing
        Me.mskAd1.MaxLength = CType(50, Short)
        Me.mskAd1.Name = "mskAd1"
        Me.mskAd1.PasswordChar = ""
        Me.mskAd1.PromptInclude = False
        Me.mskAd1.Size = New System.Drawing.Size(1111, 23)
        Me.mskAd1.TabIndex = 21
        Me.mskAd1.UpperLower = True
        '
        'mskAd2
        '
        Me.mskAd2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskAd2.BackColor = System.Drawing.SystemColors.Window
        Me.mskAd2.BorderStyle = CType(1, Short)
        Me.mskAd2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskAd2.FontBold = False
        Me.mskAd2.FontSize = CType(10, Short)
        Me.mskAd2.GEnabled = True
        Me.mskAd2.Location = New System.Drawing.Point(13, 70)
        Me.mskAd2.Mask = Nothing
        Me.mskAd2.MaxLength = CType(50, Short)
        Me.mskAd2.Name = "mskAd2"
        Me.mskAd2.PasswordChar = ""
        Me.mskAd2.PromptInclude = False
        Me.mskAd2.Size = New System.Drawing.Size(1111, 23)
        Me.mskAd2.TabIndex = 22
        Me.mskAd2.UpperLower = True
        '
        'mskAd3
        '
        Me.mskAd3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskAd3.BackColor = System.Drawing.SystemColors.Window
        Me.mskAd3.BorderStyle = CType(1, Short)
        Me.mskAd3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskAd3.FontBold = False
        Me.mskAd3.FontSize = CType(10, Short)
        Me.mskAd3.GEnabled = True
        Me.mskAd3.Location = New System.Drawing.Point(13, 119)
        Me.mskAd3.Mask = Nothing
        Me.mskAd3.MaxLength = CType(50, Short)
        Me.mskAd3.Name = "mskAd3"
        Me.mskAd3.PasswordChar = ""
        Me.mskAd3.PromptInclude = False
        Me.mskAd3.Size = New System.Drawing.Size(1111, 23)
        Me.mskAd3.TabIndex = 23
        Me.mskAd3.UpperLower = True
        '
        'mskPost
        '
        Me.mskPost.BackColor = System.Drawing.SystemColors.Window
        Me.mskPost.BorderStyle = CType(1, Short)
        Me.mskPost.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskPost.FontBold = False
        Me.mskPost.FontSize = CType(10, Short)
        Me.mskPost.GEnabled = True
        Me.mskPost.Location = New System.Drawing.Point(141, 178)
        Me.mskPost.Mask = Nothing
        Me.mskPost.MaxLength = CType(10, Short)
        Me.mskPost.Name = "mskPost"
        Me.mskPost.PasswordChar = ""
        Me.mskPost.PromptInclude = False
        Me.mskPost.Size = New System.Drawing.Size(234, 23)
        Me.mskPost.TabIndex = 25
        Me.mskPost.UpperLower = True
        '
        'mskTown
        '
        Me.mskTown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskTown.BackColor = System.Drawing.SystemColors.Window
        Me.mskTown.BorderStyle = CType(1, Short)
        Me.mskTown.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskTown.FontBold = False
        Me.mskTown.FontSize = CType(10, Short)
        Me.mskTown.GEnabled = True
        Me.mskTown.Location = New System.Drawing.Point(487, 178)
        Me.mskTown.Mask = Nothing
        Me.mskTown.MaxLength = CType(32, Short)
        Me.mskTown.Name = "mskTown"
        Me.mskTown.PasswordChar = ""
        Me.mskTown.PromptInclude = False
        Me.mskTown.Size = New System.Drawing.Size(637, 23)
        Me.mskTown.TabIndex = 27
        Me.mskTown.UpperLower = True
        '
        'mskCountry
        '
        Me.mskCountry.BackColor = System.Drawing.SystemColors.Window
        Me.mskCountry.BorderStyle = CType(1, Short)
        Me.mskCountry.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskCountry.FontBold = False
        Me.mskCountry.FontSize = CType(10, Short)
        Me.mskCountry.GEnabled = True
        Me.mskCountry.Location = New System.Drawing.Point(141, 234)
        Me.mskCountry.Mask = Nothing
        Me.mskCountry.MaxLength = CType(32, Short)
        Me.mskCountry.Name = "mskCountry"
        Me.mskCountry.PasswordChar = ""
        Me.mskCountry.PromptInclude = False
        Me.mskCountry.Size = New System.Drawing.Size(234, 23)
        Me.mskCountry.TabIndex = 29
        Me.mskCountry.UpperLower = True
        '
        'lblCountry
        '
        Me.lblCountry.AutoSize = True
        Me.lblCountry.BackColor = System.Drawing.SystemColors.Control
        Me.lblCountry.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCountry.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCountry.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCountry.Location = New System.Drawing.Point(18, 241)
        Me.lblCountry.Name = "lblCountry"
        Me.lblCountry.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCountry.Size = New System.Drawing.Size(65, 16)
        Me.lblCountry.TabIndex = 28
        Me.lblCountry.Text = "lblCountry"
        '
        'lblTown
        '
        Me.lblTown.AutoSize = True
        Me.lblTown.BackColor = System.Drawing.SystemColors.Control
        Me.lblTown.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTown.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTown.Location = New System.Drawing.Point(400, 182)
        Me.lblTown.Name = "lblTown"
        Me.lblTown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTown.Size = New System.Drawing.Size(53, 16)
        Me.lblTown.TabIndex = 26
        Me.lblTown.Text = "lblTown"
        '
        'lblPost
        '
        Me.lblPost.AutoSize = True
        Me.lblPost.BackColor = System.Drawing.SystemColors.Control
        Me.lblPost.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPost.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPost.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPost.Location = New System.Drawing.Point(18, 182)
        Me.lblPost.Name = "lblPost"
        Me.lblPost.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPost.Size = New System.Drawing.Size(45, 16)
        Me.lblPost.TabIndex = 24
        Me.lblPost.Text = "lblPost"
        '
        'mskTel
        '
        Me.mskTel.BackColor = System.Drawing.SystemColors.Window
        Me.mskTel.BorderStyle = CType(1, Short)
        Me.mskTel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskTel.FontBold = False
        Me.mskTel.FontSize = CType(10, Short)
        Me.mskTel.GEnabled = True
        Me.mskTel.Location = New System.Drawing.Point(174, 61)
        Me.mskTel.Mask = Nothing
        Me.mskTel.MaxLength = CType(20, Short)
        Me.mskTel.Name = "mskTel"
        Me.mskTel.PasswordChar = ""
        Me.mskTel.PromptInclude = False
        Me.mskTel.Size = New System.Drawing.Size(215, 23)
        Me.mskTel.TabIndex = 16
        Me.mskTel.UpperLower = True
        '
        'mskFax
        '
        Me.mskFax.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskFax.BackColor = System.Drawing.SystemColors.Window
        Me.mskFax.BorderStyle = CType(1, Short)
        Me.mskFax.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskFax.FontBold = False
        Me.mskFax.FontSize = CType(10, Short)
        Me.mskFax.GEnabled = True
        Me.mskFax.Location = New System.Drawing.Point(501, 62)
        Me.mskFax.Mask = Nothing
        Me.mskFax.MaxLength = CType(20, Short)
        Me.mskFax.Name = "mskFax"
        Me.mskFax.PasswordChar = ""
        Me.mskFax.PromptInclude = False
        Me.mskFax.Size = New System.Drawing.Size(637, 23)
        Me.mskFax.TabIndex = 18
        Me.mskFax.UpperLower = True
        '
        'mskContactName
        '
        Me.mskContactName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskContactName.BackColor = System.Drawing.SystemColors.Window
        Me.mskContactName.BorderStyle = CType(1, Short)
        Me.mskContactName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskContactName.FontBold = False
        Me.mskContactName.FontSize = CType(10, Short)
        Me.mskContactName.GEnabled = True
        Me.mskContactName.Location = New System.Drawing.Point(174, 17)
        Me.mskContactName.Mask = Nothing
        Me.mskContactName.MaxLength = CType(32, Short)
        Me.mskContactName.Name = "mskContactName"
        Me.mskContactName.PasswordChar = ""
        Me.mskContactName.PromptInclude = False
        Me.mskContactName.Size = New System.Drawing.Size(964, 23)
        Me.mskContactName.TabIndex = 14
        Me.mskContactName.UpperLower = True
        '
        'lblTel
        '
        Me.lblTel.AutoSize = True
        Me.lblTel.BackColor = System.Drawing.SystemColors.Control
        Me.lblTel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTel.Location = New System.Drawing.Point(19, 68)
        Me.lblTel.Name = "lblTel"
        Me.lblTel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTel.Size = New System.Drawing.Size(39, 16)
        Me.lblTel.TabIndex = 15
        Me.lblTel.Text = "lblTel"
        '
        'lblFax
        '
        Me.lblFax.AutoSize = True
        Me.lblFax.BackColor = System.Drawing.SystemColors.Control
        Me.lblFax.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFax.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFax.Location = New System.Drawing.Point(433, 65)
        Me.lblFax.Name = "lblFax"
        Me.lblFax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFax.Size = New System.Drawing.Size(41, 16)
        Me.lblFax.TabIndex = 17
        Me.lblFax.Text = "lblFax"
        '
        'lblContactName
        '
        Me.lblContactName.AutoSize = True
        Me.lblContactName.BackColor = System.Drawing.SystemColors.Control
        Me.lblContactName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContactName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblContactName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblContactName.Location = New System.Drawing.Point(19, 24)
        Me.lblContactName.Name = "lblContactName"
        Me.lblContactName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContactName.Size = New System.Drawing.Size(97, 16)
        Me.lblContactName.TabIndex = 13
        Me.lblContactName.Text = "lblContactName"
        '
        '_SSTab1_TabPage3
        '
        Me._SSTab1_TabPage3.Controls.Add(Me.TableLayoutPanel6)
        Me._SSTab1_TabPage3.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage3.Name = "_SSTab1_TabPage3"
        Me._SSTab1_TabPage3.Size = New System.Drawing.Size(1165, 621)
        Me._SSTab1_TabPage3.TabIndex = 3
        Me._SSTab1_TabPage3.Text = "4- &Facturation"
        Me._SSTab1_TabPage3.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.BackColor = System.Drawing.SystemColors.Control
        Me.TableLayoutPanel6.ColumnCount = 2
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.lblIBANList, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.ListFrom, 0, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.TDBGridIBAN, 0, 3)
        Me.TableLayoutPanel6.Controls.Add(Me.lblIBANCompany, 0, 2)
        Me.TableLayoutPanel6.Controls.Add(Me.TableLayoutPanel7, 1, 1)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 4
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(1165, 621)
        Me.TableLayoutPanel6.TabIndex = 70
        '
        'lblIBANList
        '
        Me.lblIBANList.AutoSize = True
        Me.lblIBANList.BackColor = System.Drawing.SystemColors.Control
        Me.lblIBANList.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIBANList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblIBANList.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIBANList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblIBANList.Location = New System.Drawing.Point(3, 0)
        Me.lblIBANList.Name = "lblIBANList"
        Me.lblIBANList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblIBANList.Size = New System.Drawing.Size(1029, 20)
        Me.lblIBANList.TabIndex = 67
        Me.lblIBANList.Text = "IBANs"
        '
        'ListFrom
        '
        Me.ListFrom.BackColor = System.Drawing.SystemColors.Window
        Me.ListFrom.Cursor = System.Windows.Forms.Cursors.Default
        Me.ListFrom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListFrom.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListFrom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListFrom.IntegralHeight = False
        Me.ListFrom.ItemHeight = 16
        Me.ListFrom.Location = New System.Drawing.Point(3, 23)
        Me.ListFrom.Name = "ListFrom"
        Me.ListFrom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ListFrom.Size = New System.Drawing.Size(1029, 284)
        Me.ListFrom.TabIndex = 63
        '
        'TDBGridIBAN
        '
        Me.TDBGridIBAN.AllowColMove = False
        Me.TDBGridIBAN.AllowColSelect = False
        Me.TDBGridIBAN.AllowSort = False
        Me.TDBGridIBAN.AllowUpdate = False
        Me.TDBGridIBAN.CaptionHeight = 17
        Me.TDBGridIBAN.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TDBGridIBAN.ExtendRightColumn = True
        Me.TDBGridIBAN.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TDBGridIBAN.GroupByCaption = "Drag a column header here to group by that column"
        Me.TDBGridIBAN.Images.Add(CType(resources.GetObject("TDBGridIBAN.Images"), System.Drawing.Image))
        Me.TDBGridIBAN.Location = New System.Drawing.Point(3, 333)
        Me.TDBGridIBAN.MarqueeStyle = CType(6, C1.Win.C1TrueDBGrid.MarqueeEnum)
        Me.TDBGridIBAN.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.TDBGridIBAN.Name = "TDBGridIBAN"
        Me.TDBGridIBAN.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.TDBGridIBAN.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.TDBGridIBAN.PreviewInfo.ZoomFactor = 75
        Me.TDBGridIBAN.PrintInfo.PageSettings = CType(resources.GetObject("TDBGridIBAN.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.TDBGridIBAN.RowHeight = 15
        Me.TDBGridIBAN.Size = New System.Drawing.Size(1029, 285)
        Me.TDBGridIBAN.TabIndex = 69
        Me.TDBGridIBAN.Text = "C1TrueDBGrid1"
        Me.TDBGridIBAN.PropBag = resources.GetString("TDBGridIBAN.PropBag")
        '
        'lblIBANCompany
        '
        Me.lblIBANCompany.AutoSize = True
        Me.lblIBANCompany.BackColor = System.Drawing.SystemColors.Control
        Me.lblIBANCompany.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIBANCompany.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblIBANCompany.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIBANCompany.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblIBANCompany.Location = New System.Drawing.Point(3, 310)
        Me.lblIBANCompany.Name = "lblIBANCompany"
        Me.lblIBANCompany.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblIBANCompany.Size = New System.Drawing.Size(1029, 20)
        Me.lblIBANCompany.TabIndex = 68
        Me.lblIBANCompany.Text = "IBAN de l'exploitant"
        '
        'TableLayoutPanel7
        '
        Me.TableLayoutPanel7.ColumnCount = 1
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel7.Controls.Add(Me.CmdAdd, 0, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.CmdRemove, 0, 1)
        Me.TableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel7.Location = New System.Drawing.Point(1038, 23)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        Me.TableLayoutPanel7.RowCount = 2
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 49.6063!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.3937!))
        Me.TableLayoutPanel7.Size = New System.Drawing.Size(124, 284)
        Me.TableLayoutPanel7.TabIndex = 44
        '
        'CmdAdd
        '
        Me.CmdAdd.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.CmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdAdd.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdAdd.Location = New System.Drawing.Point(9, 110)
        Me.CmdAdd.Name = "CmdAdd"
        Me.CmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdAdd.Size = New System.Drawing.Size(105, 27)
        Me.CmdAdd.TabIndex = 66
        Me.CmdAdd.Text = "CmdAdd"
        Me.CmdAdd.UseVisualStyleBackColor = True
        '
        'CmdRemove
        '
        Me.CmdRemove.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.CmdRemove.BackColor = System.Drawing.SystemColors.Control
        Me.CmdRemove.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdRemove.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdRemove.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdRemove.Location = New System.Drawing.Point(9, 143)
        Me.CmdRemove.Name = "CmdRemove"
        Me.CmdRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdRemove.Size = New System.Drawing.Size(105, 27)
        Me.CmdRemove.TabIndex = 65
        Me.CmdRemove.Text = "CmdRemove"
        Me.CmdRemove.UseVisualStyleBackColor = True
        '
        '_SSTab1_TabPage4
        '
        Me._SSTab1_TabPage4.BackColor = System.Drawing.SystemColors.Control
        Me._SSTab1_TabPage4.Controls.Add(Me.MskCDK_WithOrder)
        Me._SSTab1_TabPage4.Controls.Add(Me.mskCashDeskLimit)
        Me._SSTab1_TabPage4.Controls.Add(Me.LblCDK_WithOrder)
        Me._SSTab1_TabPage4.Controls.Add(Me.optCashDeskLimit)
        Me._SSTab1_TabPage4.Controls.Add(Me.optWithDongle)
        Me._SSTab1_TabPage4.Controls.Add(Me.TV1)
        Me._SSTab1_TabPage4.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage4.Name = "_SSTab1_TabPage4"
        Me._SSTab1_TabPage4.Size = New System.Drawing.Size(1165, 621)
        Me._SSTab1_TabPage4.TabIndex = 4
        Me._SSTab1_TabPage4.Text = "Tab 4"
        '
        'MskCDK_WithOrder
        '
        Me.MskCDK_WithOrder.BackColor = System.Drawing.SystemColors.Window
        Me.MskCDK_WithOrder.BorderStyle = CType(1, Short)
        Me.MskCDK_WithOrder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MskCDK_WithOrder.FontBold = False
        Me.MskCDK_WithOrder.FontSize = CType(10, Short)
        Me.MskCDK_WithOrder.GEnabled = True
        Me.MskCDK_WithOrder.Location = New System.Drawing.Point(675, 7)
        Me.MskCDK_WithOrder.Mask = "99"
        Me.MskCDK_WithOrder.MaxLength = CType(0, Short)
        Me.MskCDK_WithOrder.Name = "MskCDK_WithOrder"
        Me.MskCDK_WithOrder.PasswordChar = Nothing
        Me.MskCDK_WithOrder.PromptInclude = False
        Me.MskCDK_WithOrder.Size = New System.Drawing.Size(50, 23)
        Me.MskCDK_WithOrder.TabIndex = 5
        Me.MskCDK_WithOrder.UpperLower = False
        '
        'mskCashDeskLimit
        '
        Me.mskCashDeskLimit.BackColor = System.Drawing.SystemColors.Window
        Me.mskCashDeskLimit.BorderStyle = CType(1, Short)
        Me.mskCashDeskLimit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskCashDeskLimit.FontBold = False
        Me.mskCashDeskLimit.FontSize = CType(10, Short)
        Me.mskCashDeskLimit.GEnabled = True
        Me.mskCashDeskLimit.Location = New System.Drawing.Point(282, 7)
        Me.mskCashDeskLimit.Mask = "99"
        Me.mskCashDeskLimit.MaxLength = CType(0, Short)
        Me.mskCashDeskLimit.Name = "mskCashDeskLimit"
        Me.mskCashDeskLimit.PasswordChar = Nothing
        Me.mskCashDeskLimit.PromptInclude = False
        Me.mskCashDeskLimit.Size = New System.Drawing.Size(50, 23)
        Me.mskCashDeskLimit.TabIndex = 2
        Me.mskCashDeskLimit.UpperLower = False
        '
        'LblCDK_WithOrder
        '
        Me.LblCDK_WithOrder.AutoSize = True
        Me.LblCDK_WithOrder.BackColor = System.Drawing.SystemColors.Control
        Me.LblCDK_WithOrder.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblCDK_WithOrder.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCDK_WithOrder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblCDK_WithOrder.Location = New System.Drawing.Point(350, 10)
        Me.LblCDK_WithOrder.Name = "LblCDK_WithOrder"
        Me.LblCDK_WithOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblCDK_WithOrder.Size = New System.Drawing.Size(45, 16)
        Me.LblCDK_WithOrder.TabIndex = 4
        Me.LblCDK_WithOrder.Text = "Label1"
        '
        'optCashDeskLimit
        '
        Me.optCashDeskLimit.AutoSize = True
        Me.optCashDeskLimit.BackColor = System.Drawing.SystemColors.Control
        Me.optCashDeskLimit.Cursor = System.Windows.Forms.Cursors.Default
        Me.optCashDeskLimit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCashDeskLimit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCashDeskLimit.Location = New System.Drawing.Point(4, 8)
        Me.optCashDeskLimit.Name = "optCashDeskLimit"
        Me.optCashDeskLimit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optCashDeskLimit.Size = New System.Drawing.Size(99, 20)
        Me.optCashDeskLimit.TabIndex = 1
        Me.optCashDeskLimit.TabStop = True
        Me.optCashDeskLimit.Text = "optCashLimit"
        Me.optCashDeskLimit.UseVisualStyleBackColor = False
        '
        'optWithDongle
        '
        Me.optWithDongle.AutoSize = True
        Me.optWithDongle.BackColor = System.Drawing.SystemColors.Control
        Me.optWithDongle.Cursor = System.Windows.Forms.Cursors.Default
        Me.optWithDongle.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optWithDongle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optWithDongle.Location = New System.Drawing.Point(4, 33)
        Me.optWithDongle.Name = "optWithDongle"
        Me.optWithDongle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optWithDongle.Size = New System.Drawing.Size(109, 20)
        Me.optWithDongle.TabIndex = 3
        Me.optWithDongle.TabStop = True
        Me.optWithDongle.Text = "optWithDongle"
        Me.optWithDongle.UseVisualStyleBackColor = False
        '
        'TV1
        '
        Me.TV1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TV1.Location = New System.Drawing.Point(4, 64)
        Me.TV1.Name = "TV1"
        Me.TV1.OcxState = CType(resources.GetObject("TV1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TV1.Size = New System.Drawing.Size(1158, 552)
        Me.TV1.TabIndex = 0
        '
        '_SSTab1_TabPage5
        '
        Me._SSTab1_TabPage5.BackColor = System.Drawing.Color.Transparent
        Me._SSTab1_TabPage5.Controls.Add(Me.TableLayoutPanel5)
        Me._SSTab1_TabPage5.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage5.Name = "_SSTab1_TabPage5"
        Me._SSTab1_TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me._SSTab1_TabPage5.Size = New System.Drawing.Size(1165, 621)
        Me._SSTab1_TabPage5.TabIndex = 5
        Me._SSTab1_TabPage5.Text = "Tab 5"
        Me._SSTab1_TabPage5.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 1
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.fraExplLink, 0, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.FraCompLink, 0, 0)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 2
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(1159, 615)
        Me.TableLayoutPanel5.TabIndex = 44
        '
        'fraExplLink
        '
        Me.fraExplLink.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraExplLink.BackColor = System.Drawing.SystemColors.Control
        Me.fraExplLink.Controls.Add(Me.TableLayoutPanel3)
        Me.fraExplLink.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraExplLink.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.fraExplLink.Location = New System.Drawing.Point(3, 310)
        Me.fraExplLink.Name = "fraExplLink"
        Me.fraExplLink.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraExplLink.Size = New System.Drawing.Size(1153, 302)
        Me.fraExplLink.TabIndex = 56
        Me.fraExplLink.TabStop = False
        Me.fraExplLink.Text = "Compagnies d'exploitation"
        Me.fraExplLink.UseCompatibleTextRendering = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 52.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel4, 1, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.lstExplIn, 2, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.lstExplOut, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.lblExplOut, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.LblExplIn, 2, 0)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(6, 22)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 2
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(1141, 274)
        Me.TableLayoutPanel3.TabIndex = 44
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 1
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.CmdAddExpLink, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.cmdDelExpLink, 0, 1)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(547, 23)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 2
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(46, 248)
        Me.TableLayoutPanel4.TabIndex = 57
        '
        'CmdAddExpLink
        '
        Me.CmdAddExpLink.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CmdAddExpLink.BackColor = System.Drawing.SystemColors.Control
        Me.CmdAddExpLink.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdAddExpLink.Enabled = False
        Me.CmdAddExpLink.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdAddExpLink.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdAddExpLink.Location = New System.Drawing.Point(5, 94)
        Me.CmdAddExpLink.Name = "CmdAddExpLink"
        Me.CmdAddExpLink.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdAddExpLink.Size = New System.Drawing.Size(36, 27)
        Me.CmdAddExpLink.TabIndex = 56
        Me.CmdAddExpLink.Text = ">"
        Me.CmdAddExpLink.UseVisualStyleBackColor = True
        '
        'cmdDelExpLink
        '
        Me.cmdDelExpLink.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdDelExpLink.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelExpLink.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelExpLink.Enabled = False
        Me.cmdDelExpLink.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelExpLink.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelExpLink.Location = New System.Drawing.Point(5, 127)
        Me.cmdDelExpLink.Name = "cmdDelExpLink"
        Me.cmdDelExpLink.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelExpLink.Size = New System.Drawing.Size(36, 27)
        Me.cmdDelExpLink.TabIndex = 55
        Me.cmdDelExpLink.Text = "<"
        Me.cmdDelExpLink.UseVisualStyleBackColor = True
        '
        'lstExplIn
        '
        Me.lstExplIn.BackColor = System.Drawing.SystemColors.Window
        Me.lstExplIn.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstExplIn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstExplIn.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstExplIn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstExplIn.IntegralHeight = False
        Me.lstExplIn.ItemHeight = 16
        Me.lstExplIn.Location = New System.Drawing.Point(599, 23)
        Me.lstExplIn.Name = "lstExplIn"
        Me.lstExplIn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstExplIn.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstExplIn.Size = New System.Drawing.Size(539, 248)
        Me.lstExplIn.Sorted = True
        Me.lstExplIn.TabIndex = 57
        '
        'lstExplOut
        '
        Me.lstExplOut.BackColor = System.Drawing.SystemColors.Window
        Me.lstExplOut.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstExplOut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstExplOut.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstExplOut.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstExplOut.IntegralHeight = False
        Me.lstExplOut.ItemHeight = 16
        Me.lstExplOut.Location = New System.Drawing.Point(3, 23)
        Me.lstExplOut.Name = "lstExplOut"
        Me.lstExplOut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstExplOut.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstExplOut.Size = New System.Drawing.Size(538, 248)
        Me.lstExplOut.Sorted = True
        Me.lstExplOut.TabIndex = 58
        '
        'lblExplOut
        '
        Me.lblExplOut.AutoSize = True
        Me.lblExplOut.BackColor = System.Drawing.SystemColors.Control
        Me.lblExplOut.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblExplOut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblExplOut.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExplOut.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblExplOut.Location = New System.Drawing.Point(3, 0)
        Me.lblExplOut.Name = "lblExplOut"
        Me.lblExplOut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblExplOut.Size = New System.Drawing.Size(538, 20)
        Me.lblExplOut.TabIndex = 60
        Me.lblExplOut.Text = "T&itres"
        '
        'LblExplIn
        '
        Me.LblExplIn.AutoSize = True
        Me.LblExplIn.BackColor = System.Drawing.SystemColors.Control
        Me.LblExplIn.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblExplIn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LblExplIn.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblExplIn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblExplIn.Location = New System.Drawing.Point(599, 0)
        Me.LblExplIn.Name = "LblExplIn"
        Me.LblExplIn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblExplIn.Size = New System.Drawing.Size(539, 20)
        Me.LblExplIn.TabIndex = 59
        Me.LblExplIn.Text = "Titres du &groupe"
        '
        'FraCompLink
        '
        Me.FraCompLink.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FraCompLink.BackColor = System.Drawing.SystemColors.Control
        Me.FraCompLink.Controls.Add(Me.TableLayoutPanel1)
        Me.FraCompLink.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraCompLink.Location = New System.Drawing.Point(3, 3)
        Me.FraCompLink.Name = "FraCompLink"
        Me.FraCompLink.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraCompLink.Size = New System.Drawing.Size(1153, 301)
        Me.FraCompLink.TabIndex = 55
        Me.FraCompLink.TabStop = False
        Me.FraCompLink.Text = "Compagnies de config"
        Me.FraCompLink.UseCompatibleTextRendering = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 52.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lstConfOut, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lstConfIn, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblIn, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblOut, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(6, 22)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1141, 273)
        Me.TableLayoutPanel1.TabIndex = 70
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.cmdAddCompLink, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdDelCompLink, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(547, 23)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 51.06383!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 48.93617!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(46, 247)
        Me.TableLayoutPanel2.TabIndex = 71
        '
        'cmdAddCompLink
        '
        Me.cmdAddCompLink.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdAddCompLink.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddCompLink.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddCompLink.Enabled = False
        Me.cmdAddCompLink.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddCompLink.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddCompLink.Location = New System.Drawing.Point(5, 97)
        Me.cmdAddCompLink.Name = "cmdAddCompLink"
        Me.cmdAddCompLink.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddCompLink.Size = New System.Drawing.Size(36, 26)
        Me.cmdAddCompLink.TabIndex = 56
        Me.cmdAddCompLink.Text = ">"
        Me.cmdAddCompLink.UseVisualStyleBackColor = True
        '
        'cmdDelCompLink
        '
        Me.cmdDelCompLink.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdDelCompLink.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelCompLink.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelCompLink.Enabled = False
        Me.cmdDelCompLink.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelCompLink.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelCompLink.Location = New System.Drawing.Point(5, 129)
        Me.cmdDelCompLink.Name = "cmdDelCompLink"
        Me.cmdDelCompLink.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelCompLink.Size = New System.Drawing.Size(36, 26)
        Me.cmdDelCompLink.TabIndex = 55
        Me.cmdDelCompLink.Text = "<"
        Me.cmdDelCompLink.UseVisualStyleBackColor = True
        '
        'lstConfOut
        '
        Me.lstConfOut.BackColor = System.Drawing.SystemColors.Window
        Me.lstConfOut.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstConfOut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstConfOut.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstConfOut.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstConfOut.IntegralHeight = False
        Me.lstConfOut.ItemHeight = 16
        Me.lstConfOut.Location = New System.Drawing.Point(3, 23)
        Me.lstConfOut.Name = "lstConfOut"
        Me.lstConfOut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstConfOut.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstConfOut.Size = New System.Drawing.Size(538, 247)
        Me.lstConfOut.Sorted = True
        Me.lstConfOut.TabIndex = 58
        '
        'lstConfIn
        '
        Me.lstConfIn.BackColor = System.Drawing.SystemColors.Window
        Me.lstConfIn.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstConfIn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstConfIn.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstConfIn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstConfIn.IntegralHeight = False
        Me.lstConfIn.ItemHeight = 16
        Me.lstConfIn.Location = New System.Drawing.Point(599, 23)
        Me.lstConfIn.Name = "lstConfIn"
        Me.lstConfIn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstConfIn.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstConfIn.Size = New System.Drawing.Size(539, 247)
        Me.lstConfIn.Sorted = True
        Me.lstConfIn.TabIndex = 57
        '
        'lblIn
        '
        Me.lblIn.AutoSize = True
        Me.lblIn.BackColor = System.Drawing.SystemColors.Control
        Me.lblIn.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblIn.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblIn.Location = New System.Drawing.Point(599, 0)
        Me.lblIn.Name = "lblIn"
        Me.lblIn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblIn.Size = New System.Drawing.Size(539, 20)
        Me.lblIn.TabIndex = 59
        Me.lblIn.Text = "Titres du &groupe"
        '
        'lblOut
        '
        Me.lblOut.AutoSize = True
        Me.lblOut.BackColor = System.Drawing.SystemColors.Control
        Me.lblOut.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblOut.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOut.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOut.Location = New System.Drawing.Point(3, 0)
        Me.lblOut.Name = "lblOut"
        Me.lblOut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOut.Size = New System.Drawing.Size(538, 20)
        Me.lblOut.TabIndex = 60
        Me.lblOut.Text = "T&itres"
        '
        '_SSTab1_TabPage6
        '
        Me._SSTab1_TabPage6.BackColor = System.Drawing.SystemColors.Control
        Me._SSTab1_TabPage6.Controls.Add(Me.fraAddReport)
        Me._SSTab1_TabPage6.Controls.Add(Me.fraTermBook)
        Me._SSTab1_TabPage6.Controls.Add(Me.fraFreeBook)
        Me._SSTab1_TabPage6.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage6.Name = "_SSTab1_TabPage6"
        Me._SSTab1_TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me._SSTab1_TabPage6.Size = New System.Drawing.Size(1165, 621)
        Me._SSTab1_TabPage6.TabIndex = 6
        Me._SSTab1_TabPage6.Text = "TABBooks"
        '
        'fraAddReport
        '
        Me.fraAddReport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraAddReport.Controls.Add(Me.lblAddReport)
        Me.fraAddReport.Controls.Add(Me.cmbAddReport)
        Me.fraAddReport.Location = New System.Drawing.Point(32, 358)
        Me.fraAddReport.Name = "fraAddReport"
        Me.fraAddReport.Size = New System.Drawing.Size(1099, 92)
        Me.fraAddReport.TabIndex = 2
        Me.fraAddReport.TabStop = False
        Me.fraAddReport.Text = "Raport additionnel"
        '
        'lblAddReport
        '
        Me.lblAddReport.AutoSize = True
        Me.lblAddReport.Location = New System.Drawing.Point(36, 39)
        Me.lblAddReport.Name = "lblAddReport"
        Me.lblAddReport.Size = New System.Drawing.Size(141, 16)
        Me.lblAddReport.TabIndex = 18
        Me.lblAddReport.Text = "Basé sur l'information :"
        '
        'cmbAddReport
        '
        Me.cmbAddReport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbAddReport.BackColor = System.Drawing.SystemColors.Window
        Me.cmbAddReport.FontSize = CType(10, Short)
        Me.cmbAddReport.GEnabled = True
        Me.cmbAddReport.Location = New System.Drawing.Point(251, 33)
        Me.cmbAddReport.Mask = Nothing
        Me.cmbAddReport.MaxLength = CType(5, Short)
        Me.cmbAddReport.Name = "cmbAddReport"
        Me.cmbAddReport.SelectedIndex = -1
        Me.cmbAddReport.SelectedItem = Nothing
        Me.cmbAddReport.Size = New System.Drawing.Size(810, 26)
        Me.cmbAddReport.TabIndex = 17
        Me.cmbAddReport.Tabul = True
        Me.cmbAddReport.TextProportion = 0.16
        Me.cmbAddReport.UpperLower = False
        Me.cmbAddReport.VisibleText = True
        '
        'fraTermBook
        '
        Me.fraTermBook.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraTermBook.BackColor = System.Drawing.SystemColors.Control
        Me.fraTermBook.Controls.Add(Me.cmbTermBook)
        Me.fraTermBook.Controls.Add(Me.lblTermBook)
        Me.fraTermBook.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraTermBook.Location = New System.Drawing.Point(32, 249)
        Me.fraTermBook.Name = "fraTermBook"
        Me.fraTermBook.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraTermBook.Size = New System.Drawing.Size(1099, 73)
        Me.fraTermBook.TabIndex = 1
        Me.fraTermBook.TabStop = False
        Me.fraTermBook.Text = "fraTermBook"
        Me.fraTermBook.UseCompatibleTextRendering = True
        '
        'cmbTermBook
        '
        Me.cmbTermBook.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTermBook.BackColor = System.Drawing.SystemColors.Window
        Me.cmbTermBook.FontSize = CType(10, Short)
        Me.cmbTermBook.GEnabled = True
        Me.cmbTermBook.Location = New System.Drawing.Point(251, 32)
        Me.cmbTermBook.Mask = Nothing
        Me.cmbTermBook.MaxLength = CType(5, Short)
        Me.cmbTermBook.Name = "cmbTermBook"
        Me.cmbTermBook.SelectedIndex = -1
        Me.cmbTermBook.SelectedItem = Nothing
        Me.cmbTermBook.Size = New System.Drawing.Size(810, 26)
        Me.cmbTermBook.TabIndex = 16
        Me.cmbTermBook.Tabul = True
        Me.cmbTermBook.TextProportion = 0.16
        Me.cmbTermBook.UpperLower = False
        Me.cmbTermBook.VisibleText = True
        '
        'lblTermBook
        '
        Me.lblTermBook.AutoSize = True
        Me.lblTermBook.BackColor = System.Drawing.SystemColors.Control
        Me.lblTermBook.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTermBook.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTermBook.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTermBook.Location = New System.Drawing.Point(36, 32)
        Me.lblTermBook.Name = "lblTermBook"
        Me.lblTermBook.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTermBook.Size = New System.Drawing.Size(88, 16)
        Me.lblTermBook.TabIndex = 18
        Me.lblTermBook.Text = "lblTermBook :"
        '
        'fraFreeBook
        '
        Me.fraFreeBook.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraFreeBook.BackColor = System.Drawing.SystemColors.Control
        Me.fraFreeBook.Controls.Add(Me.cmbFreeBookInfo2)
        Me.fraFreeBook.Controls.Add(Me.cmbFreeBookInfo1)
        Me.fraFreeBook.Controls.Add(Me.cmbFreeBookSaleDiscount)
        Me.fraFreeBook.Controls.Add(Me.lblFreeBookSaleDiscount)
        Me.fraFreeBook.Controls.Add(Me.lblFreeBookInfo1)
        Me.fraFreeBook.Controls.Add(Me.lblFreeBookInfo2)
        Me.fraFreeBook.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraFreeBook.Location = New System.Drawing.Point(32, 33)
        Me.fraFreeBook.Name = "fraFreeBook"
        Me.fraFreeBook.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraFreeBook.Size = New System.Drawing.Size(1099, 186)
        Me.fraFreeBook.TabIndex = 0
        Me.fraFreeBook.TabStop = False
        Me.fraFreeBook.Text = "fraFreeBook"
        Me.fraFreeBook.UseCompatibleTextRendering = True
        '
        'cmbFreeBookInfo2
        '
        Me.cmbFreeBookInfo2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbFreeBookInfo2.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFreeBookInfo2.FontSize = CType(10, Short)
        Me.cmbFreeBookInfo2.GEnabled = True
        Me.cmbFreeBookInfo2.Location = New System.Drawing.Point(251, 135)
        Me.cmbFreeBookInfo2.Mask = Nothing
        Me.cmbFreeBookInfo2.MaxLength = CType(5, Short)
        Me.cmbFreeBookInfo2.Name = "cmbFreeBookInfo2"
        Me.cmbFreeBookInfo2.SelectedIndex = -1
        Me.cmbFreeBookInfo2.SelectedItem = Nothing
        Me.cmbFreeBookInfo2.Size = New System.Drawing.Size(810, 26)
        Me.cmbFreeBookInfo2.TabIndex = 16
        Me.cmbFreeBookInfo2.Tabul = True
        Me.cmbFreeBookInfo2.TextProportion = 0.16
        Me.cmbFreeBookInfo2.UpperLower = False
        Me.cmbFreeBookInfo2.VisibleText = True
        '
        'cmbFreeBookInfo1
        '
        Me.cmbFreeBookInfo1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbFreeBookInfo1.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFreeBookInfo1.FontSize = CType(10, Short)
        Me.cmbFreeBookInfo1.GEnabled = True
        Me.cmbFreeBookInfo1.Location = New System.Drawing.Point(251, 84)
        Me.cmbFreeBookInfo1.Mask = Nothing
        Me.cmbFreeBookInfo1.MaxLength = CType(5, Short)
        Me.cmbFreeBookInfo1.Name = "cmbFreeBookInfo1"
        Me.cmbFreeBookInfo1.SelectedIndex = -1
        Me.cmbFreeBookInfo1.SelectedItem = Nothing
        Me.cmbFreeBookInfo1.Size = New System.Drawing.Size(810, 26)
        Me.cmbFreeBookInfo1.TabIndex = 16
        Me.cmbFreeBookInfo1.Tabul = True
        Me.cmbFreeBookInfo1.TextProportion = 0.16
        Me.cmbFreeBookInfo1.UpperLower = False
        Me.cmbFreeBookInfo1.VisibleText = True
        '
        'cmbFreeBookSaleDiscount
        '
        Me.cmbFreeBookSaleDiscount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbFreeBookSaleDiscount.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFreeBookSaleDiscount.FontSize = CType(10, Short)
        Me.cmbFreeBookSaleDiscount.GEnabled = True
        Me.cmbFreeBookSaleDiscount.Location = New System.Drawing.Point(251, 34)
        Me.cmbFreeBookSaleDiscount.Mask = Nothing
        Me.cmbFreeBookSaleDiscount.MaxLength = CType(5, Short)
        Me.cmbFreeBookSaleDiscount.Name = "cmbFreeBookSaleDiscount"
        Me.cmbFreeBookSaleDiscount.SelectedIndex = -1
        Me.cmbFreeBookSaleDiscount.SelectedItem = Nothing
        Me.cmbFreeBookSaleDiscount.Size = New System.Drawing.Size(810, 26)
        Me.cmbFreeBookSaleDiscount.TabIndex = 16
        Me.cmbFreeBookSaleDiscount.Tabul = True
        Me.cmbFreeBookSaleDiscount.TextProportion = 0.16
        Me.cmbFreeBookSaleDiscount.UpperLower = False
        Me.cmbFreeBookSaleDiscount.VisibleText = True
        '
        'lblFreeBookSaleDiscount
        '
        Me.lblFreeBookSaleDiscount.AutoSize = True
        Me.lblFreeBookSaleDiscount.BackColor = System.Drawing.SystemColors.Control
        Me.lblFreeBookSaleDiscount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFreeBookSaleDiscount.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFreeBookSaleDiscount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFreeBookSaleDiscount.Location = New System.Drawing.Point(32, 34)
        Me.lblFreeBookSaleDiscount.Name = "lblFreeBookSaleDiscount"
        Me.lblFreeBookSaleDiscount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFreeBookSaleDiscount.Size = New System.Drawing.Size(156, 16)
        Me.lblFreeBookSaleDiscount.TabIndex = 11
        Me.lblFreeBookSaleDiscount.Text = "lblFreeBookSaleDiscount :"
        '
        'lblFreeBookInfo1
        '
        Me.lblFreeBookInfo1.AutoSize = True
        Me.lblFreeBookInfo1.BackColor = System.Drawing.SystemColors.Control
        Me.lblFreeBookInfo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFreeBookInfo1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFreeBookInfo1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFreeBookInfo1.Location = New System.Drawing.Point(32, 87)
        Me.lblFreeBookInfo1.Name = "lblFreeBookInfo1"
        Me.lblFreeBookInfo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFreeBookInfo1.Size = New System.Drawing.Size(112, 16)
        Me.lblFreeBookInfo1.TabIndex = 13
        Me.lblFreeBookInfo1.Text = "lblFreeBookInfo1 :"
        '
        'lblFreeBookInfo2
        '
        Me.lblFreeBookInfo2.AutoSize = True
        Me.lblFreeBookInfo2.BackColor = System.Drawing.SystemColors.Control
        Me.lblFreeBookInfo2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFreeBookInfo2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFreeBookInfo2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFreeBookInfo2.Location = New System.Drawing.Point(32, 141)
        Me.lblFreeBookInfo2.Name = "lblFreeBookInfo2"
        Me.lblFreeBookInfo2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFreeBookInfo2.Size = New System.Drawing.Size(112, 16)
        Me.lblFreeBookInfo2.TabIndex = 15
        Me.lblFreeBookInfo2.Text = "lblFreeBookInfo2 :"
        '
        '_SSTab1_TabPage7
        '
        Me._SSTab1_TabPage7.BackColor = System.Drawing.SystemColors.Control
        Me._SSTab1_TabPage7.Controls.Add(Me.grpServer)
        Me._SSTab1_TabPage7.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage7.Name = "_SSTab1_TabPage7"
        Me._SSTab1_TabPage7.Size = New System.Drawing.Size(1165, 621)
        Me._SSTab1_TabPage7.TabIndex = 7
        Me._SSTab1_TabPage7.Text = "SMTP_Conf"
        '
        'grpServer
        '
        Me.grpServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpServer.BackColor = System.Drawing.SystemColors.Control
        Me.grpServer.Controls.Add(Me.chkSSL)
        Me.grpServer.Controls.Add(Me.mskMail)
        Me.grpServer.Controls.Add(Me.lblMail)
        Me.grpServer.Controls.Add(Me.txtPassword)
        Me.grpServer.Controls.Add(Me.txtLogin)
        Me.grpServer.Controls.Add(Me.txtServerPort)
        Me.grpServer.Controls.Add(Me.txtServerName)
        Me.grpServer.Controls.Add(Me.lblPassword)
        Me.grpServer.Controls.Add(Me.lblLogin)
        Me.grpServer.Controls.Add(Me.lblServerPort)
        Me.grpServer.Controls.Add(Me.lblServerName)
        Me.grpServer.Location = New System.Drawing.Point(4, 18)
        Me.grpServer.Name = "grpServer"
        Me.grpServer.Size = New System.Drawing.Size(1149, 362)
        Me.grpServer.TabIndex = 0
        Me.grpServer.TabStop = False
        Me.grpServer.Text = "grpServer"
        '
        'chkSSL
        '
        Me.chkSSL.AutoSize = True
        Me.chkSSL.Location = New System.Drawing.Point(12, 324)
        Me.chkSSL.Name = "chkSSL"
        Me.chkSSL.Size = New System.Drawing.Size(99, 20)
        Me.chkSSL.TabIndex = 23
        Me.chkSSL.Text = "SSL Protocol"
        Me.chkSSL.UseVisualStyleBackColor = True
        '
        'mskMail
        '
        Me.mskMail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskMail.BackColor = System.Drawing.SystemColors.Window
        Me.mskMail.BorderStyle = CType(1, Short)
        Me.mskMail.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskMail.FontBold = False
        Me.mskMail.FontSize = CType(10, Short)
        Me.mskMail.GEnabled = True
        Me.mskMail.Location = New System.Drawing.Point(188, 23)
        Me.mskMail.Mask = Nothing
        Me.mskMail.MaxLength = CType(64, Short)
        Me.mskMail.Name = "mskMail"
        Me.mskMail.PasswordChar = ""
        Me.mskMail.PromptInclude = False
        Me.mskMail.Size = New System.Drawing.Size(955, 23)
        Me.mskMail.TabIndex = 22
        Me.mskMail.UpperLower = True
        '
        'lblMail
        '
        Me.lblMail.AutoSize = True
        Me.lblMail.BackColor = System.Drawing.SystemColors.Control
        Me.lblMail.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMail.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMail.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMail.Location = New System.Drawing.Point(9, 26)
        Me.lblMail.Name = "lblMail"
        Me.lblMail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMail.Size = New System.Drawing.Size(44, 16)
        Me.lblMail.TabIndex = 21
        Me.lblMail.Text = "lblMail"
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPassword.Location = New System.Drawing.Point(188, 257)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(955, 23)
        Me.txtPassword.TabIndex = 5
        '
        'txtLogin
        '
        Me.txtLogin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLogin.Location = New System.Drawing.Point(188, 197)
        Me.txtLogin.Name = "txtLogin"
        Me.txtLogin.Size = New System.Drawing.Size(955, 23)
        Me.txtLogin.TabIndex = 6
        '
        'txtServerPort
        '
        Me.txtServerPort.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtServerPort.Location = New System.Drawing.Point(188, 138)
        Me.txtServerPort.Name = "txtServerPort"
        Me.txtServerPort.Size = New System.Drawing.Size(955, 23)
        Me.txtServerPort.TabIndex = 5
        '
        'txtServerName
        '
        Me.txtServerName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtServerName.Location = New System.Drawing.Point(188, 79)
        Me.txtServerName.Name = "txtServerName"
        Me.txtServerName.Size = New System.Drawing.Size(955, 23)
        Me.txtServerName.TabIndex = 4
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(9, 260)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(68, 16)
        Me.lblPassword.TabIndex = 3
        Me.lblPassword.Text = "Password:"
        '
        'lblLogin
        '
        Me.lblLogin.AutoSize = True
        Me.lblLogin.Location = New System.Drawing.Point(9, 200)
        Me.lblLogin.Name = "lblLogin"
        Me.lblLogin.Size = New System.Drawing.Size(43, 16)
        Me.lblLogin.TabIndex = 2
        Me.lblLogin.Text = "Login:"
        '
        'lblServerPort
        '
        Me.lblServerPort.AutoSize = True
        Me.lblServerPort.Location = New System.Drawing.Point(9, 141)
        Me.lblServerPort.Name = "lblServerPort"
        Me.lblServerPort.Size = New System.Drawing.Size(78, 16)
        Me.lblServerPort.TabIndex = 1
        Me.lblServerPort.Text = "Server Port:"
        '
        'lblServerName
        '
        Me.lblServerName.AutoSize = True
        Me.lblServerName.Location = New System.Drawing.Point(9, 82)
        Me.lblServerName.Name = "lblServerName"
        Me.lblServerName.Size = New System.Drawing.Size(88, 16)
        Me.lblServerName.TabIndex = 0
        Me.lblServerName.Text = "Server Name:"
        '
        '_SSTab1_TabPage8
        '
        Me._SSTab1_TabPage8.BackColor = System.Drawing.SystemColors.Control
        Me._SSTab1_TabPage8.Controls.Add(Me.lblReceiptSecondLanguage)
        Me._SSTab1_TabPage8.Controls.Add(Me.TableLayoutPanel8)
        Me._SSTab1_TabPage8.Controls.Add(Me.cmbLanguages)
        Me._SSTab1_TabPage8.Controls.Add(Me.chkMultilingual)
        Me._SSTab1_TabPage8.Controls.Add(Me.mskCom)
        Me._SSTab1_TabPage8.Controls.Add(Me.lblCom)
        Me._SSTab1_TabPage8.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage8.Name = "_SSTab1_TabPage8"
        Me._SSTab1_TabPage8.Size = New System.Drawing.Size(1165, 621)
        Me._SSTab1_TabPage8.TabIndex = 8
        Me._SSTab1_TabPage8.Text = "Receipt Footer"
        '
        'lblReceiptSecondLanguage
        '
        Me.lblReceiptSecondLanguage.AutoSize = True
        Me.lblReceiptSecondLanguage.Location = New System.Drawing.Point(305, 18)
        Me.lblReceiptSecondLanguage.Name = "lblReceiptSecondLanguage"
        Me.lblReceiptSecondLanguage.Size = New System.Drawing.Size(109, 16)
        Me.lblReceiptSecondLanguage.TabIndex = 1
        Me.lblReceiptSecondLanguage.Text = "Second Language"
        Me.lblReceiptSecondLanguage.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblReceiptSecondLanguage.Visible = False
        '
        'TableLayoutPanel8
        '
        Me.TableLayoutPanel8.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel8.ColumnCount = 2
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel8.Controls.Add(Me.lblReceiptFooter, 0, 0)
        Me.TableLayoutPanel8.Controls.Add(Me.cmdFont, 1, 0)
        Me.TableLayoutPanel8.Controls.Add(Me.lblEmailBody, 0, 2)
        Me.TableLayoutPanel8.Controls.Add(Me.txtReceiptEmailBody, 0, 3)
        Me.TableLayoutPanel8.Controls.Add(Me.txtReceiptFooter, 0, 1)
        Me.TableLayoutPanel8.Location = New System.Drawing.Point(23, 114)
        Me.TableLayoutPanel8.Name = "TableLayoutPanel8"
        Me.TableLayoutPanel8.RowCount = 4
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33.0!))
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33.0!))
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel8.Size = New System.Drawing.Size(1119, 484)
        Me.TableLayoutPanel8.TabIndex = 57
        '
        'lblReceiptFooter
        '
        Me.lblReceiptFooter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblReceiptFooter.Location = New System.Drawing.Point(3, 0)
        Me.lblReceiptFooter.Margin = New System.Windows.Forms.Padding(3, 0, 3, 5)
        Me.lblReceiptFooter.Name = "lblReceiptFooter"
        Me.lblReceiptFooter.Size = New System.Drawing.Size(553, 28)
        Me.lblReceiptFooter.TabIndex = 0
        Me.lblReceiptFooter.Text = "Receipt Footer"
        Me.lblReceiptFooter.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'cmdFont
        '
        Me.cmdFont.Dock = System.Windows.Forms.DockStyle.Right
        Me.cmdFont.Location = New System.Drawing.Point(992, 3)
        Me.cmdFont.Name = "cmdFont"
        Me.cmdFont.Size = New System.Drawing.Size(124, 27)
        Me.cmdFont.TabIndex = 0
        Me.cmdFont.Text = "Change font"
        Me.cmdFont.UseVisualStyleBackColor = True
        '
        'lblEmailBody
        '
        Me.lblEmailBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblEmailBody.Location = New System.Drawing.Point(3, 242)
        Me.lblEmailBody.Margin = New System.Windows.Forms.Padding(3, 0, 3, 5)
        Me.lblEmailBody.Name = "lblEmailBody"
        Me.lblEmailBody.Size = New System.Drawing.Size(553, 28)
        Me.lblEmailBody.TabIndex = 56
        Me.lblEmailBody.Text = "Email body"
        Me.lblEmailBody.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'txtReceiptEmailBody
        '
        Me.TableLayoutPanel8.SetColumnSpan(Me.txtReceiptEmailBody, 2)
        Me.txtReceiptEmailBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtReceiptEmailBody.Location = New System.Drawing.Point(3, 278)
        Me.txtReceiptEmailBody.Multiline = True
        Me.txtReceiptEmailBody.Name = "txtReceiptEmailBody"
        Me.txtReceiptEmailBody.Size = New System.Drawing.Size(1113, 203)
        Me.txtReceiptEmailBody.TabIndex = 1
        '
        'txtReceiptFooter
        '
        Me.TableLayoutPanel8.SetColumnSpan(Me.txtReceiptFooter, 2)
        Me.txtReceiptFooter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtReceiptFooter.Location = New System.Drawing.Point(3, 36)
        Me.txtReceiptFooter.Multiline = True
        Me.txtReceiptFooter.Name = "txtReceiptFooter"
        Me.txtReceiptFooter.Size = New System.Drawing.Size(1113, 203)
        Me.txtReceiptFooter.TabIndex = 1
        '
        'cmbLanguages
        '
        Me.cmbLanguages.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLanguages.FormattingEnabled = True
        Me.cmbLanguages.Location = New System.Drawing.Point(424, 16)
        Me.cmbLanguages.Name = "cmbLanguages"
        Me.cmbLanguages.Size = New System.Drawing.Size(127, 24)
        Me.cmbLanguages.TabIndex = 2
        Me.cmbLanguages.Visible = False
        '
        'chkMultilingual
        '
        Me.chkMultilingual.AutoSize = True
        Me.chkMultilingual.Location = New System.Drawing.Point(29, 16)
        Me.chkMultilingual.Name = "chkMultilingual"
        Me.chkMultilingual.Size = New System.Drawing.Size(117, 20)
        Me.chkMultilingual.TabIndex = 0
        Me.chkMultilingual.Text = "Bilingual receipt"
        Me.chkMultilingual.UseVisualStyleBackColor = True
        '
        'mskCom
        '
        Me.mskCom.AcceptsReturn = True
        Me.mskCom.BackColor = System.Drawing.SystemColors.Window
        Me.mskCom.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.mskCom.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskCom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.mskCom.Location = New System.Drawing.Point(26, 78)
        Me.mskCom.MaxLength = 64
        Me.mskCom.Multiline = True
        Me.mskCom.Name = "mskCom"
        Me.mskCom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.mskCom.Size = New System.Drawing.Size(525, 25)
        Me.mskCom.TabIndex = 4
        '
        'lblCom
        '
        Me.lblCom.AutoSize = True
        Me.lblCom.BackColor = System.Drawing.SystemColors.Control
        Me.lblCom.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCom.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCom.Location = New System.Drawing.Point(26, 54)
        Me.lblCom.Name = "lblCom"
        Me.lblCom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCom.Size = New System.Drawing.Size(53, 16)
        Me.lblCom.TabIndex = 3
        Me.lblCom.Text = "&Libellé :"
        '
        'TabPageFtp
        '
        Me.TabPageFtp.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageFtp.Controls.Add(Me.panelFtp)
        Me.TabPageFtp.Controls.Add(Me.chkFtpEnabled)
        Me.TabPageFtp.Location = New System.Drawing.Point(4, 22)
        Me.TabPageFtp.Name = "TabPageFtp"
        Me.TabPageFtp.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageFtp.Size = New System.Drawing.Size(1165, 621)
        Me.TabPageFtp.TabIndex = 9
        Me.TabPageFtp.Text = "TabPageFtp"
        '
        'panelFtp
        '
        Me.panelFtp.Controls.Add(Me.lblFtpHost)
        Me.panelFtp.Controls.Add(Me.txtFtpPassword)
        Me.panelFtp.Controls.Add(Me.txtFtpHost)
        Me.panelFtp.Controls.Add(Me.txtFtpUser)
        Me.panelFtp.Controls.Add(Me.lblFtpUser)
        Me.panelFtp.Controls.Add(Me.lblFtpPassword)
        Me.panelFtp.Location = New System.Drawing.Point(0, 32)
        Me.panelFtp.Name = "panelFtp"
        Me.panelFtp.Size = New System.Drawing.Size(849, 194)
        Me.panelFtp.TabIndex = 7
        '
        'lblFtpHost
        '
        Me.lblFtpHost.AutoSize = True
        Me.lblFtpHost.Location = New System.Drawing.Point(6, 9)
        Me.lblFtpHost.Name = "lblFtpHost"
        Me.lblFtpHost.Size = New System.Drawing.Size(64, 16)
        Me.lblFtpHost.TabIndex = 1
        Me.lblFtpHost.Text = "lblFtpHost"
        '
        'txtFtpPassword
        '
        Me.txtFtpPassword.Location = New System.Drawing.Point(130, 66)
        Me.txtFtpPassword.MaxLength = 50
        Me.txtFtpPassword.Name = "txtFtpPassword"
        Me.txtFtpPassword.Size = New System.Drawing.Size(313, 23)
        Me.txtFtpPassword.TabIndex = 6
        '
        'txtFtpHost
        '
        Me.txtFtpHost.Location = New System.Drawing.Point(130, 6)
        Me.txtFtpHost.MaxLength = 128
        Me.txtFtpHost.Name = "txtFtpHost"
        Me.txtFtpHost.Size = New System.Drawing.Size(522, 23)
        Me.txtFtpHost.TabIndex = 2
        '
        'txtFtpUser
        '
        Me.txtFtpUser.Location = New System.Drawing.Point(130, 37)
        Me.txtFtpUser.MaxLength = 50
        Me.txtFtpUser.Name = "txtFtpUser"
        Me.txtFtpUser.Size = New System.Drawing.Size(313, 23)
        Me.txtFtpUser.TabIndex = 5
        '
        'lblFtpUser
        '
        Me.lblFtpUser.AutoSize = True
        Me.lblFtpUser.Location = New System.Drawing.Point(6, 40)
        Me.lblFtpUser.Name = "lblFtpUser"
        Me.lblFtpUser.Size = New System.Drawing.Size(65, 16)
        Me.lblFtpUser.TabIndex = 3
        Me.lblFtpUser.Text = "lblFtpUser"
        '
        'lblFtpPassword
        '
        Me.lblFtpPassword.AutoSize = True
        Me.lblFtpPassword.Location = New System.Drawing.Point(6, 69)
        Me.lblFtpPassword.Name = "lblFtpPassword"
        Me.lblFtpPassword.Size = New System.Drawing.Size(94, 16)
        Me.lblFtpPassword.TabIndex = 4
        Me.lblFtpPassword.Text = "lblFtpPassword"
        '
        'chkFtpEnabled
        '
        Me.chkFtpEnabled.AutoSize = True
        Me.chkFtpEnabled.Location = New System.Drawing.Point(6, 6)
        Me.chkFtpEnabled.Name = "chkFtpEnabled"
        Me.chkFtpEnabled.Size = New System.Drawing.Size(109, 20)
        Me.chkFtpEnabled.TabIndex = 0
        Me.chkFtpEnabled.Text = "chkFtpEnabled"
        Me.chkFtpEnabled.UseVisualStyleBackColor = True
        '
        'panelValidationButtons
        '
        Me.panelValidationButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelValidationButtons.Controls.Add(Me.cmdHelp)
        Me.panelValidationButtons.Controls.Add(Me.cmdCancel)
        Me.panelValidationButtons.Controls.Add(Me.cmdConfig)
        Me.panelValidationButtons.Controls.Add(Me.CmdPrint)
        Me.panelValidationButtons.Controls.Add(Me.cmdOk)
        Me.panelValidationButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.panelValidationButtons.Location = New System.Drawing.Point(441, 716)
        Me.panelValidationButtons.Name = "panelValidationButtons"
        Me.panelValidationButtons.Size = New System.Drawing.Size(736, 32)
        Me.panelValidationButtons.TabIndex = 46
        '
        'ImageList1
        '
        Me.ImageList1.Enabled = True
        Me.ImageList1.Location = New System.Drawing.Point(0, 0)
        Me.ImageList1.Name = "ImageList1"
        Me.ImageList1.OcxState = CType(resources.GetObject("ImageList1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ImageList1.Size = New System.Drawing.Size(38, 38)
        Me.ImageList1.TabIndex = 43
        '
        'mdiCompany
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(1184, 762)
        Me.Controls.Add(Me.panelValidationButtons)
        Me.Controls.Add(Me.fraId)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.frmCalendar)
        Me.Controls.Add(Me.ImageList1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 27)
        Me.MinimumSize = New System.Drawing.Size(755, 468)
        Me.Name = "mdiCompany"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "mdiCompany"
        Me.fraId.ResumeLayout(False)
        Me.fraId.PerformLayout()
        CType(Me.picexp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frmCalendar.ResumeLayout(False)
        Me.frmCalendar.PerformLayout()
        CType(Me.GComboWea, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboAct, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me._SSTab1_TabPage0.PerformLayout()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskRefExt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskAct, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskCapital, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskStatut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskTaxID, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage2.ResumeLayout(False)
        Me._SSTab1_TabPage2.PerformLayout()
        CType(Me.GComboEndValidityList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbSecondCurrency, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraCancel.ResumeLayout(False)
        Me.fraCancelMoreInfo.ResumeLayout(False)
        Me.fraCancelMoreInfo.PerformLayout()
        CType(Me.GComboPriceGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboDay, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage1.ResumeLayout(False)
        Me._SSTab1_TabPage1.PerformLayout()
        Me.frmAd.ResumeLayout(False)
        Me.frmAd.PerformLayout()
        CType(Me.mskAd1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskAd2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskAd3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskPost, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskTown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskCountry, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskTel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskFax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskContactName, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage3.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel6.PerformLayout()
        CType(Me.TDBGridIBAN, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me._SSTab1_TabPage4.ResumeLayout(False)
        Me._SSTab1_TabPage4.PerformLayout()
        CType(Me.MskCDK_WithOrder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskCashDeskLimit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TV1, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage5.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.fraExplLink.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.FraCompLink.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me._SSTab1_TabPage6.ResumeLayout(False)
        Me.fraAddReport.ResumeLayout(False)
        Me.fraAddReport.PerformLayout()
        CType(Me.cmbAddReport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraTermBook.ResumeLayout(False)
        Me.fraTermBook.PerformLayout()
        CType(Me.cmbTermBook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraFreeBook.ResumeLayout(False)
        Me.fraFreeBook.PerformLayout()
        CType(Me.cmbFreeBookInfo2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbFreeBookInfo1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbFreeBookSaleDiscount, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage7.ResumeLayout(False)
        Me.grpServer.ResumeLayout(False)
        Me.grpServer.PerformLayout()
        CType(Me.mskMail, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage8.ResumeLayout(False)
        Me._SSTab1_TabPage8.PerformLayout()
        Me.TableLayoutPanel8.ResumeLayout(False)
        Me.TableLayoutPanel8.PerformLayout()
        Me.TabPageFtp.ResumeLayout(False)
        Me.TabPageFtp.PerformLayout()
        Me.panelFtp.ResumeLayout(False)
        Me.panelFtp.PerformLayout()
        Me.panelValidationButtons.ResumeLayout(False)
        CType(Me.ImageList1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class

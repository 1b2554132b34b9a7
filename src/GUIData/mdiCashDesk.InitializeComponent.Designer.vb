Imports System.ComponentModel
Imports System.Data.SqlTypes
Imports GUI
Imports GBasic
Imports System.Data.SqlClient
Imports System.Windows.Forms

Partial Class mdiCashDesk
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiCashDesk))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.GComboBoxSiteProfile = New GXComboBox.GComboBox()
        Me.lblSiteProfile = New System.Windows.Forms.Label()
        Me.fraFeatures = New System.Windows.Forms.GroupBox()
        Me.chkOrder = New System.Windows.Forms.CheckBox()
        Me.chkSale = New System.Windows.Forms.CheckBox()
        Me.chkIsAutomat = New System.Windows.Forms.CheckBox()
        Me.lblLockKey = New System.Windows.Forms.Label()
        Me.lblGeo = New System.Windows.Forms.Label()
        Me.chkKeepPermissionData = New System.Windows.Forms.CheckBox()
        Me.lblCDType = New System.Windows.Forms.Label()
        Me.lblLabel = New System.Windows.Forms.Label()
        Me.mskLabel = New GXMask.GMask()
        Me.GComboCDType = New GXCombo.GCombo()
        Me.GComboGeo = New GXCombo.GCombo()
        Me.mskLockKey = New GXMask.GMask()
        Me.fraTrans = New System.Windows.Forms.GroupBox()
        Me.chkAutoSendShift = New System.Windows.Forms.CheckBox()
        Me.chkAutoReceiveInventory = New System.Windows.Forms.CheckBox()
        Me.chkUseFtp = New System.Windows.Forms.CheckBox()
        Me.cmdBrowseNetworkPath = New System.Windows.Forms.Button()
        Me.txtNetworkPath = New System.Windows.Forms.TextBox()
        Me.lblNetworkPath = New System.Windows.Forms.Label()
        Me.GComboDG = New GXCombo.GCombo()
        Me.GComboACC = New GXCombo.GCombo()
        Me.GComboPartAccInv = New GXCombo.GCombo()
        Me.lblPartAccInv = New System.Windows.Forms.Label()
        Me.lblAcc = New System.Windows.Forms.Label()
        Me.lblDG = New System.Windows.Forms.Label()
        Me.cmdPasteKey = New System.Windows.Forms.Button()
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.grpLanguages = New System.Windows.Forms.GroupBox()
        Me.cmdUp = New System.Windows.Forms.Button()
        Me.cmdDown = New System.Windows.Forms.Button()
        Me.lstLanguages = New System.Windows.Forms.CheckedListBox()
        Me.grpShiftParameters = New System.Windows.Forms.GroupBox()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.GComboUser = New GXCombo.GCombo()
        Me.GComboPaymentType = New GXCombo.GCombo()
        Me.GComboCashDeskModel = New GXCombo.GCombo()
        Me.lblCashDeskModel = New System.Windows.Forms.Label()
        Me.lblPaymentType = New System.Windows.Forms.Label()
        Me.GComboCashPaymentType = New GXCombo.GCombo()
        Me.lblCashPaymentType = New System.Windows.Forms.Label()
        Me.mskStopCashDesk = New GXMask.GMask()
        Me.lblStopCashDeskHour = New System.Windows.Forms.Label()
        Me.chkAutomatSendOnDisk = New System.Windows.Forms.CheckBox()
        Me.grpScheduling = New System.Windows.Forms.GroupBox()
        Me.mskStartHour = New GXMask.GMask()
        Me.lblStartHour = New System.Windows.Forms.Label()
        Me.mskRestartHour = New GXMask.GMask()
        Me.lblRestartHour = New System.Windows.Forms.Label()
        Me.mskSendTransactions = New GXMask.GMask()
        Me.lblSendTransactionsHour = New System.Windows.Forms.Label()
        Me.grpVendingMachineOptions = New System.Windows.Forms.GroupBox()
        Me.GComboExtensionPriceGroup = New GXComboBox.GComboBox()
        Me.chkAExtensionEnabled = New System.Windows.Forms.CheckBox()
        Me.GComboReloadPriceGroup = New GXComboBox.GComboBox()
        Me.grpProductSelection = New System.Windows.Forms.GroupBox()
        Me.optAutomatDisplayModeSingle = New System.Windows.Forms.RadioButton()
        Me.optAutomatDisplayMode3Screen = New System.Windows.Forms.RadioButton()
        Me.optAutomatDisplayMode4Screen = New System.Windows.Forms.RadioButton()
        Me.lblExtensionPriceGroup = New System.Windows.Forms.Label()
        Me.chkAReloadEnabled = New System.Windows.Forms.CheckBox()
        Me.lblReloadPriceGroup = New System.Windows.Forms.Label()
        Me.chkReceiptRequired = New System.Windows.Forms.CheckBox()
        Me.chkForceDeposit = New System.Windows.Forms.CheckBox()
        Me.lblChangeValidityHour = New System.Windows.Forms.Label()
        Me.chkDisplayTermAmount = New System.Windows.Forms.CheckBox()
        Me.mskChangeValidity = New GXMask.GMask()
        Me.grpPaylaterOptions = New System.Windows.Forms.GroupBox()
        Me.lblPayLaterFilter = New System.Windows.Forms.Label()
        Me.GComboPayLaterFilter = New GXComboBox.GComboBox()
        Me.chkAPayLaterEnabled = New System.Windows.Forms.CheckBox()
        Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
        Me.grpBoxTab2 = New System.Windows.Forms.GroupBox()
        Me.cmdDel = New System.Windows.Forms.Button()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.LstSaleProfDst = New System.Windows.Forms.ListBox()
        Me.lstSaleProfSrc = New System.Windows.Forms.ListBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.lblCodeValue = New System.Windows.Forms.Label()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.mskCode = New GXMask.GMask()
        Me.picCashDesk = New System.Windows.Forms.PictureBox()
        Me.fraId = New System.Windows.Forms.GroupBox()
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        CType(Me.GComboBoxSiteProfile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraFeatures.SuspendLayout()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboCDType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboGeo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskLockKey, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraTrans.SuspendLayout()
        CType(Me.GComboDG, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboACC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboPartAccInv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.grpLanguages.SuspendLayout()
        Me.grpShiftParameters.SuspendLayout()
        CType(Me.GComboUser, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboPaymentType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboCashDeskModel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboCashPaymentType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskStopCashDesk, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpScheduling.SuspendLayout()
        CType(Me.mskStartHour, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskRestartHour, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskSendTransactions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpVendingMachineOptions.SuspendLayout()
        CType(Me.GComboExtensionPriceGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboReloadPriceGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpProductSelection.SuspendLayout()
        CType(Me.mskChangeValidity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpPaylaterOptions.SuspendLayout()
        CType(Me.GComboPayLaterFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage2.SuspendLayout()
        Me.grpBoxTab2.SuspendLayout()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCashDesk, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraId.SuspendLayout()
        Me.SuspendLayout()
        '
        'SSTab1
        '
        Me.SSTab1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
        Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(11, 67)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(1139, 630)
        Me.SSTab1.TabIndex = 1
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.GComboBoxSiteProfile)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblSiteProfile)
        Me._SSTab1_TabPage0.Controls.Add(Me.fraFeatures)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblLockKey)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblGeo)
        Me._SSTab1_TabPage0.Controls.Add(Me.chkKeepPermissionData)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblCDType)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.mskLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.GComboCDType)
        Me._SSTab1_TabPage0.Controls.Add(Me.GComboGeo)
        Me._SSTab1_TabPage0.Controls.Add(Me.mskLockKey)
        Me._SSTab1_TabPage0.Controls.Add(Me.fraTrans)
        Me._SSTab1_TabPage0.Controls.Add(Me.cmdPasteKey)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(1131, 604)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "Tab 0"
        '
        'GComboBoxSiteProfile
        '
        Me.GComboBoxSiteProfile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboBoxSiteProfile.BackColor = System.Drawing.SystemColors.Window
        Me.GComboBoxSiteProfile.FontSize = CType(10, Short)
        Me.GComboBoxSiteProfile.GEnabled = True
        Me.GComboBoxSiteProfile.Location = New System.Drawing.Point(243, 211)
        Me.GComboBoxSiteProfile.Mask = Nothing
        Me.GComboBoxSiteProfile.MaxLength = CType(5, Short)
        Me.GComboBoxSiteProfile.Name = "GComboBoxSiteProfile"
        Me.GComboBoxSiteProfile.SelectedIndex = -1
        Me.GComboBoxSiteProfile.SelectedItem = Nothing
        Me.GComboBoxSiteProfile.Size = New System.Drawing.Size(813, 25)
        Me.GComboBoxSiteProfile.TabIndex = 10
        Me.GComboBoxSiteProfile.Tabul = True
        Me.GComboBoxSiteProfile.TextProportion = 0.15R
        Me.GComboBoxSiteProfile.UpperLower = False
        Me.GComboBoxSiteProfile.VisibleText = True
        '
        'lblSiteProfile
        '
        Me.lblSiteProfile.AutoSize = True
        Me.lblSiteProfile.BackColor = System.Drawing.SystemColors.Control
        Me.lblSiteProfile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSiteProfile.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSiteProfile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSiteProfile.Location = New System.Drawing.Point(33, 215)
        Me.lblSiteProfile.Name = "lblSiteProfile"
        Me.lblSiteProfile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSiteProfile.Size = New System.Drawing.Size(84, 16)
        Me.lblSiteProfile.TabIndex = 9
        Me.lblSiteProfile.Text = "lblSiteProfile:"
        '
        'fraFeatures
        '
        Me.fraFeatures.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraFeatures.BackColor = System.Drawing.SystemColors.Control
        Me.fraFeatures.Controls.Add(Me.chkOrder)
        Me.fraFeatures.Controls.Add(Me.chkSale)
        Me.fraFeatures.Controls.Add(Me.chkIsAutomat)
        Me.fraFeatures.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraFeatures.Location = New System.Drawing.Point(20, 254)
        Me.fraFeatures.Name = "fraFeatures"
        Me.fraFeatures.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraFeatures.Size = New System.Drawing.Size(1087, 97)
        Me.fraFeatures.TabIndex = 11
        Me.fraFeatures.TabStop = False
        Me.fraFeatures.Text = "fraFeatures"
        Me.fraFeatures.UseCompatibleTextRendering = True
        '
        'chkOrder
        '
        Me.chkOrder.AutoSize = True
        Me.chkOrder.BackColor = System.Drawing.SystemColors.Control
        Me.chkOrder.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkOrder.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOrder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkOrder.Location = New System.Drawing.Point(16, 69)
        Me.chkOrder.Name = "chkOrder"
        Me.chkOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkOrder.Size = New System.Drawing.Size(79, 20)
        Me.chkOrder.TabIndex = 2
        Me.chkOrder.Text = "chkOrder"
        Me.chkOrder.UseVisualStyleBackColor = False
        '
        'chkSale
        '
        Me.chkSale.AutoSize = True
        Me.chkSale.BackColor = System.Drawing.SystemColors.Control
        Me.chkSale.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSale.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSale.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSale.Location = New System.Drawing.Point(16, 21)
        Me.chkSale.Name = "chkSale"
        Me.chkSale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSale.Size = New System.Drawing.Size(71, 20)
        Me.chkSale.TabIndex = 0
        Me.chkSale.Text = "chkSale"
        Me.chkSale.UseVisualStyleBackColor = False
        '
        'chkIsAutomat
        '
        Me.chkIsAutomat.AutoSize = True
        Me.chkIsAutomat.BackColor = System.Drawing.SystemColors.Control
        Me.chkIsAutomat.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIsAutomat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIsAutomat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkIsAutomat.Location = New System.Drawing.Point(16, 45)
        Me.chkIsAutomat.Name = "chkIsAutomat"
        Me.chkIsAutomat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIsAutomat.Size = New System.Drawing.Size(104, 20)
        Me.chkIsAutomat.TabIndex = 1
        Me.chkIsAutomat.Text = "chkIsAutomat"
        Me.chkIsAutomat.UseVisualStyleBackColor = False
        '
        'lblLockKey
        '
        Me.lblLockKey.AutoSize = True
        Me.lblLockKey.BackColor = System.Drawing.SystemColors.Control
        Me.lblLockKey.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLockKey.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockKey.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLockKey.Location = New System.Drawing.Point(33, 114)
        Me.lblLockKey.Name = "lblLockKey"
        Me.lblLockKey.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLockKey.Size = New System.Drawing.Size(75, 16)
        Me.lblLockKey.TabIndex = 4
        Me.lblLockKey.Text = "lblLockKey :"
        '
        'lblGeo
        '
        Me.lblGeo.AutoSize = True
        Me.lblGeo.BackColor = System.Drawing.SystemColors.Control
        Me.lblGeo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGeo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGeo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGeo.Location = New System.Drawing.Point(33, 162)
        Me.lblGeo.Name = "lblGeo"
        Me.lblGeo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGeo.Size = New System.Drawing.Size(52, 16)
        Me.lblGeo.TabIndex = 7
        Me.lblGeo.Text = "lblGeo :"
        '
        'chkKeepPermissionData
        '
        Me.chkKeepPermissionData.AutoSize = True
        Me.chkKeepPermissionData.Location = New System.Drawing.Point(449, 293)
        Me.chkKeepPermissionData.Name = "chkKeepPermissionData"
        Me.chkKeepPermissionData.Size = New System.Drawing.Size(356, 20)
        Me.chkKeepPermissionData.TabIndex = 10
        Me.chkKeepPermissionData.Text = "Keep permission data (No Longer Used, To Be Removed) "
        Me.chkKeepPermissionData.UseVisualStyleBackColor = True
        Me.chkKeepPermissionData.Visible = False
        '
        'lblCDType
        '
        Me.lblCDType.AutoSize = True
        Me.lblCDType.BackColor = System.Drawing.SystemColors.Control
        Me.lblCDType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCDType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCDType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCDType.Location = New System.Drawing.Point(33, 71)
        Me.lblCDType.Name = "lblCDType"
        Me.lblCDType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCDType.Size = New System.Drawing.Size(74, 16)
        Me.lblCDType.TabIndex = 2
        Me.lblCDType.Text = "lblCDType :"
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel.Location = New System.Drawing.Point(33, 27)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel.Size = New System.Drawing.Size(60, 16)
        Me.lblLabel.TabIndex = 0
        Me.lblLabel.Text = "lblLabel :"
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
        Me.mskLabel.Location = New System.Drawing.Point(244, 23)
        Me.mskLabel.Mask = Nothing
        Me.mskLabel.MaxLength = CType(64, Short)
        Me.mskLabel.Name = "mskLabel"
        Me.mskLabel.PasswordChar = Nothing
        Me.mskLabel.PromptInclude = False
        Me.mskLabel.Size = New System.Drawing.Size(812, 23)
        Me.mskLabel.TabIndex = 1
        Me.mskLabel.UpperLower = True
        '
        'GComboCDType
        '
        Me.GComboCDType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboCDType.BackColor = System.Drawing.SystemColors.Window
        Me.GComboCDType.BoundColumn = Nothing
        Me.GComboCDType.BoundText = ""
        Me.GComboCDType.DSN = Nothing
        Me.GComboCDType.FontSize = CType(10, Short)
        Me.GComboCDType.GEnabled = True
        Me.GComboCDType.ListField = Nothing
        Me.GComboCDType.Location = New System.Drawing.Point(244, 68)
        Me.GComboCDType.Mask = Nothing
        Me.GComboCDType.MaxLength = CType(0, Short)
        Me.GComboCDType.Name = "GComboCDType"
        Me.GComboCDType.SelectedIndex = -1
        Me.GComboCDType.Size = New System.Drawing.Size(812, 25)
        Me.GComboCDType.SQL = Nothing
        Me.GComboCDType.TabIndex = 3
        Me.GComboCDType.Tabul = True
        Me.GComboCDType.TextProportion = 0.15R
        Me.GComboCDType.UpperLower = False
        Me.GComboCDType.VisibleText = False
        '
        'GComboGeo
        '
        Me.GComboGeo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboGeo.BackColor = System.Drawing.SystemColors.Window
        Me.GComboGeo.BoundColumn = Nothing
        Me.GComboGeo.BoundText = ""
        Me.GComboGeo.DSN = Nothing
        Me.GComboGeo.FontSize = CType(10, Short)
        Me.GComboGeo.GEnabled = True
        Me.GComboGeo.ListField = Nothing
        Me.GComboGeo.Location = New System.Drawing.Point(244, 162)
        Me.GComboGeo.Mask = Nothing
        Me.GComboGeo.MaxLength = CType(5, Short)
        Me.GComboGeo.Name = "GComboGeo"
        Me.GComboGeo.SelectedIndex = -1
        Me.GComboGeo.Size = New System.Drawing.Size(812, 25)
        Me.GComboGeo.SQL = Nothing
        Me.GComboGeo.TabIndex = 8
        Me.GComboGeo.Tabul = True
        Me.GComboGeo.TextProportion = 0.15R
        Me.GComboGeo.UpperLower = False
        Me.GComboGeo.VisibleText = True
        '
        'mskLockKey
        '
        Me.mskLockKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskLockKey.BackColor = System.Drawing.SystemColors.Window
        Me.mskLockKey.BorderStyle = CType(1, Short)
        Me.mskLockKey.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskLockKey.FontBold = False
        Me.mskLockKey.FontSize = CType(10, Short)
        Me.mskLockKey.GEnabled = True
        Me.mskLockKey.Location = New System.Drawing.Point(244, 114)
        Me.mskLockKey.Mask = Nothing
        Me.mskLockKey.MaxLength = CType(128, Short)
        Me.mskLockKey.Name = "mskLockKey"
        Me.mskLockKey.PasswordChar = Nothing
        Me.mskLockKey.PromptInclude = False
        Me.mskLockKey.Size = New System.Drawing.Size(812, 23)
        Me.mskLockKey.TabIndex = 5
        Me.mskLockKey.UpperLower = True
        '
        'fraTrans
        '
        Me.fraTrans.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraTrans.BackColor = System.Drawing.SystemColors.Control
        Me.fraTrans.Controls.Add(Me.chkAutoSendShift)
        Me.fraTrans.Controls.Add(Me.chkAutoReceiveInventory)
        Me.fraTrans.Controls.Add(Me.chkUseFtp)
        Me.fraTrans.Controls.Add(Me.cmdBrowseNetworkPath)
        Me.fraTrans.Controls.Add(Me.txtNetworkPath)
        Me.fraTrans.Controls.Add(Me.lblNetworkPath)
        Me.fraTrans.Controls.Add(Me.GComboDG)
        Me.fraTrans.Controls.Add(Me.GComboACC)
        Me.fraTrans.Controls.Add(Me.GComboPartAccInv)
        Me.fraTrans.Controls.Add(Me.lblPartAccInv)
        Me.fraTrans.Controls.Add(Me.lblAcc)
        Me.fraTrans.Controls.Add(Me.lblDG)
        Me.fraTrans.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraTrans.Location = New System.Drawing.Point(20, 367)
        Me.fraTrans.Name = "fraTrans"
        Me.fraTrans.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraTrans.Size = New System.Drawing.Size(1087, 234)
        Me.fraTrans.TabIndex = 12
        Me.fraTrans.TabStop = False
        Me.fraTrans.Text = "fraTrans"
        Me.fraTrans.UseCompatibleTextRendering = True
        '
        'chkAutoSendShift
        '
        Me.chkAutoSendShift.AutoSize = True
        Me.chkAutoSendShift.BackColor = System.Drawing.SystemColors.Control
        Me.chkAutoSendShift.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAutoSendShift.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutoSendShift.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAutoSendShift.Location = New System.Drawing.Point(15, 200)
        Me.chkAutoSendShift.Name = "chkAutoSendShift"
        Me.chkAutoSendShift.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAutoSendShift.Size = New System.Drawing.Size(127, 20)
        Me.chkAutoSendShift.TabIndex = 37
        Me.chkAutoSendShift.Text = "chkAutoSendShift"
        Me.chkAutoSendShift.UseVisualStyleBackColor = False
        '
        'chkAutoReceiveInventory
        '
        Me.chkAutoReceiveInventory.AutoSize = True
        Me.chkAutoReceiveInventory.BackColor = System.Drawing.SystemColors.Control
        Me.chkAutoReceiveInventory.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAutoReceiveInventory.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutoReceiveInventory.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAutoReceiveInventory.Location = New System.Drawing.Point(15, 174)
        Me.chkAutoReceiveInventory.Name = "chkAutoReceiveInventory"
        Me.chkAutoReceiveInventory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAutoReceiveInventory.Size = New System.Drawing.Size(169, 20)
        Me.chkAutoReceiveInventory.TabIndex = 36
        Me.chkAutoReceiveInventory.Text = "chkAutoReceiveInventory"
        Me.chkAutoReceiveInventory.UseVisualStyleBackColor = False
        '
        'chkUseFtp
        '
        Me.chkUseFtp.AutoSize = True
        Me.chkUseFtp.BackColor = System.Drawing.SystemColors.Control
        Me.chkUseFtp.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUseFtp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseFtp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUseFtp.Location = New System.Drawing.Point(16, 148)
        Me.chkUseFtp.Name = "chkUseFtp"
        Me.chkUseFtp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUseFtp.Size = New System.Drawing.Size(85, 20)
        Me.chkUseFtp.TabIndex = 35
        Me.chkUseFtp.Text = "chkUseFtp"
        Me.chkUseFtp.UseVisualStyleBackColor = False
        '
        'cmdBrowseNetworkPath
        '
        Me.cmdBrowseNetworkPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowseNetworkPath.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBrowseNetworkPath.Location = New System.Drawing.Point(1042, 115)
        Me.cmdBrowseNetworkPath.Name = "cmdBrowseNetworkPath"
        Me.cmdBrowseNetworkPath.Size = New System.Drawing.Size(28, 22)
        Me.cmdBrowseNetworkPath.TabIndex = 34
        Me.cmdBrowseNetworkPath.Text = "..."
        Me.cmdBrowseNetworkPath.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdBrowseNetworkPath.UseVisualStyleBackColor = True
        '
        'txtNetworkPath
        '
        Me.txtNetworkPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNetworkPath.Location = New System.Drawing.Point(224, 114)
        Me.txtNetworkPath.Name = "txtNetworkPath"
        Me.txtNetworkPath.Size = New System.Drawing.Size(812, 23)
        Me.txtNetworkPath.TabIndex = 6
        '
        'lblNetworkPath
        '
        Me.lblNetworkPath.AutoSize = True
        Me.lblNetworkPath.BackColor = System.Drawing.SystemColors.Control
        Me.lblNetworkPath.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNetworkPath.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNetworkPath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNetworkPath.Location = New System.Drawing.Point(13, 117)
        Me.lblNetworkPath.Name = "lblNetworkPath"
        Me.lblNetworkPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNetworkPath.Size = New System.Drawing.Size(98, 16)
        Me.lblNetworkPath.TabIndex = 5
        Me.lblNetworkPath.Text = "lblNetworkPath:"
        '
        'GComboDG
        '
        Me.GComboDG.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboDG.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboDG.BoundColumn = Nothing
        Me.GComboDG.BoundText = ""
        Me.GComboDG.DSN = Nothing
        Me.GComboDG.FontSize = CType(10, Short)
        Me.GComboDG.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboDG.GEnabled = True
        Me.GComboDG.ListField = Nothing
        Me.GComboDG.Location = New System.Drawing.Point(225, 25)
        Me.GComboDG.Mask = Nothing
        Me.GComboDG.MaxLength = CType(5, Short)
        Me.GComboDG.Name = "GComboDG"
        Me.GComboDG.SelectedIndex = -1
        Me.GComboDG.Size = New System.Drawing.Size(811, 25)
        Me.GComboDG.SQL = Nothing
        Me.GComboDG.TabIndex = 1
        Me.GComboDG.Tabul = True
        Me.GComboDG.TextProportion = 0.15R
        Me.GComboDG.UpperLower = False
        Me.GComboDG.VisibleText = True
        '
        'GComboACC
        '
        Me.GComboACC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboACC.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboACC.BoundColumn = Nothing
        Me.GComboACC.BoundText = ""
        Me.GComboACC.DSN = Nothing
        Me.GComboACC.FontSize = CType(10, Short)
        Me.GComboACC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboACC.GEnabled = True
        Me.GComboACC.ListField = Nothing
        Me.GComboACC.Location = New System.Drawing.Point(225, 67)
        Me.GComboACC.Mask = Nothing
        Me.GComboACC.MaxLength = CType(5, Short)
        Me.GComboACC.Name = "GComboACC"
        Me.GComboACC.SelectedIndex = -1
        Me.GComboACC.Size = New System.Drawing.Size(811, 25)
        Me.GComboACC.SQL = Nothing
        Me.GComboACC.TabIndex = 4
        Me.GComboACC.Tabul = True
        Me.GComboACC.TextProportion = 0.15R
        Me.GComboACC.UpperLower = False
        Me.GComboACC.VisibleText = True
        '
        'GComboPartAccInv
        '
        Me.GComboPartAccInv.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboPartAccInv.BoundColumn = Nothing
        Me.GComboPartAccInv.BoundText = ""
        Me.GComboPartAccInv.DSN = Nothing
        Me.GComboPartAccInv.FontSize = CType(10, Short)
        Me.GComboPartAccInv.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboPartAccInv.GEnabled = True
        Me.GComboPartAccInv.ListField = Nothing
        Me.GComboPartAccInv.Location = New System.Drawing.Point(225, 67)
        Me.GComboPartAccInv.Mask = Nothing
        Me.GComboPartAccInv.MaxLength = CType(0, Short)
        Me.GComboPartAccInv.Name = "GComboPartAccInv"
        Me.GComboPartAccInv.SelectedIndex = -1
        Me.GComboPartAccInv.Size = New System.Drawing.Size(500, 25)
        Me.GComboPartAccInv.SQL = Nothing
        Me.GComboPartAccInv.TabIndex = 3
        Me.GComboPartAccInv.Tabul = True
        Me.GComboPartAccInv.TextProportion = 0.25R
        Me.GComboPartAccInv.UpperLower = False
        Me.GComboPartAccInv.VisibleText = True
        '
        'lblPartAccInv
        '
        Me.lblPartAccInv.AutoSize = True
        Me.lblPartAccInv.BackColor = System.Drawing.SystemColors.Control
        Me.lblPartAccInv.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPartAccInv.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPartAccInv.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPartAccInv.Location = New System.Drawing.Point(12, 71)
        Me.lblPartAccInv.Name = "lblPartAccInv"
        Me.lblPartAccInv.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPartAccInv.Size = New System.Drawing.Size(50, 16)
        Me.lblPartAccInv.TabIndex = 2
        Me.lblPartAccInv.Text = "lblAcc :"
        '
        'lblAcc
        '
        Me.lblAcc.AutoSize = True
        Me.lblAcc.BackColor = System.Drawing.SystemColors.Control
        Me.lblAcc.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAcc.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAcc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAcc.Location = New System.Drawing.Point(12, 73)
        Me.lblAcc.Name = "lblAcc"
        Me.lblAcc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAcc.Size = New System.Drawing.Size(50, 16)
        Me.lblAcc.TabIndex = 3
        Me.lblAcc.Text = "lblAcc :"
        '
        'lblDG
        '
        Me.lblDG.AutoSize = True
        Me.lblDG.BackColor = System.Drawing.SystemColors.Control
        Me.lblDG.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDG.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDG.Location = New System.Drawing.Point(12, 32)
        Me.lblDG.Name = "lblDG"
        Me.lblDG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDG.Size = New System.Drawing.Size(46, 16)
        Me.lblDG.TabIndex = 0
        Me.lblDG.Text = "lblDG :"
        '
        'cmdPasteKey
        '
        Me.cmdPasteKey.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPasteKey.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPasteKey.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPasteKey.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPasteKey.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPasteKey.Location = New System.Drawing.Point(1062, 114)
        Me.cmdPasteKey.Name = "cmdPasteKey"
        Me.cmdPasteKey.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPasteKey.Size = New System.Drawing.Size(56, 23)
        Me.cmdPasteKey.TabIndex = 6
        Me.cmdPasteKey.Text = "Paste"
        Me.cmdPasteKey.UseVisualStyleBackColor = True
        '
        '_SSTab1_TabPage1
        '
        Me._SSTab1_TabPage1.Controls.Add(Me.TableLayoutPanel1)
        Me._SSTab1_TabPage1.Controls.Add(Me.grpVendingMachineOptions)
        Me._SSTab1_TabPage1.Controls.Add(Me.grpPaylaterOptions)
        Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        Me._SSTab1_TabPage1.Size = New System.Drawing.Size(1131, 604)
        Me._SSTab1_TabPage1.TabIndex = 1
        Me._SSTab1_TabPage1.Text = "Tab 1"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.grpLanguages, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.grpShiftParameters, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.grpScheduling, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 72.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1128, 265)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'grpLanguages
        '
        Me.grpLanguages.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpLanguages.Controls.Add(Me.cmdUp)
        Me.grpLanguages.Controls.Add(Me.cmdDown)
        Me.grpLanguages.Controls.Add(Me.lstLanguages)
        Me.grpLanguages.Location = New System.Drawing.Point(831, 133)
        Me.grpLanguages.Name = "grpLanguages"
        Me.grpLanguages.Size = New System.Drawing.Size(294, 114)
        Me.grpLanguages.TabIndex = 2
        Me.grpLanguages.TabStop = False
        Me.grpLanguages.Text = "Languages"
        '
        'cmdUp
        '
        Me.cmdUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdUp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdUp.Enabled = False
        Me.cmdUp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUp.Image = CType(resources.GetObject("cmdUp.Image"), System.Drawing.Image)
        Me.cmdUp.Location = New System.Drawing.Point(254, 23)
        Me.cmdUp.Name = "cmdUp"
        Me.cmdUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUp.Size = New System.Drawing.Size(32, 26)
        Me.cmdUp.TabIndex = 1
        Me.cmdUp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdUp.UseVisualStyleBackColor = True
        '
        'cmdDown
        '
        Me.cmdDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDown.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDown.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDown.Enabled = False
        Me.cmdDown.Font = New System.Drawing.Font("Wingdings", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdDown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDown.Image = CType(resources.GetObject("cmdDown.Image"), System.Drawing.Image)
        Me.cmdDown.Location = New System.Drawing.Point(254, 53)
        Me.cmdDown.Name = "cmdDown"
        Me.cmdDown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDown.Size = New System.Drawing.Size(32, 26)
        Me.cmdDown.TabIndex = 2
        Me.cmdDown.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdDown.UseVisualStyleBackColor = True
        '
        'lstLanguages
        '
        Me.lstLanguages.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstLanguages.BackColor = System.Drawing.SystemColors.Window
        Me.lstLanguages.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstLanguages.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLanguages.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstLanguages.HorizontalScrollbar = True
        Me.lstLanguages.IntegralHeight = False
        Me.lstLanguages.Location = New System.Drawing.Point(8, 23)
        Me.lstLanguages.Name = "lstLanguages"
        Me.lstLanguages.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstLanguages.Size = New System.Drawing.Size(240, 85)
        Me.lstLanguages.TabIndex = 0
        '
        'grpShiftParameters
        '
        Me.grpShiftParameters.Controls.Add(Me.lblUser)
        Me.grpShiftParameters.Controls.Add(Me.GComboUser)
        Me.grpShiftParameters.Controls.Add(Me.GComboPaymentType)
        Me.grpShiftParameters.Controls.Add(Me.GComboCashDeskModel)
        Me.grpShiftParameters.Controls.Add(Me.lblCashDeskModel)
        Me.grpShiftParameters.Controls.Add(Me.lblPaymentType)
        Me.grpShiftParameters.Controls.Add(Me.GComboCashPaymentType)
        Me.grpShiftParameters.Controls.Add(Me.lblCashPaymentType)
        Me.grpShiftParameters.Controls.Add(Me.mskStopCashDesk)
        Me.grpShiftParameters.Controls.Add(Me.lblStopCashDeskHour)
        Me.grpShiftParameters.Controls.Add(Me.chkAutomatSendOnDisk)
        Me.grpShiftParameters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpShiftParameters.Location = New System.Drawing.Point(3, 3)
        Me.grpShiftParameters.Name = "grpShiftParameters"
        Me.TableLayoutPanel1.SetRowSpan(Me.grpShiftParameters, 2)
        Me.grpShiftParameters.Size = New System.Drawing.Size(822, 259)
        Me.grpShiftParameters.TabIndex = 0
        Me.grpShiftParameters.TabStop = False
        Me.grpShiftParameters.Text = "Shift Parameters"
        '
        'lblUser
        '
        Me.lblUser.BackColor = System.Drawing.SystemColors.Control
        Me.lblUser.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUser.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUser.Location = New System.Drawing.Point(12, 22)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUser.Size = New System.Drawing.Size(181, 16)
        Me.lblUser.TabIndex = 0
        Me.lblUser.Text = "User:"
        '
        'GComboUser
        '
        Me.GComboUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboUser.BackColor = System.Drawing.SystemColors.Window
        Me.GComboUser.BoundColumn = Nothing
        Me.GComboUser.BoundText = ""
        Me.GComboUser.DSN = Nothing
        Me.GComboUser.FontSize = CType(10, Short)
        Me.GComboUser.GEnabled = True
        Me.GComboUser.ListField = Nothing
        Me.GComboUser.Location = New System.Drawing.Point(229, 18)
        Me.GComboUser.Mask = Nothing
        Me.GComboUser.MaxLength = CType(5, Short)
        Me.GComboUser.Name = "GComboUser"
        Me.GComboUser.SelectedIndex = -1
        Me.GComboUser.Size = New System.Drawing.Size(587, 25)
        Me.GComboUser.SQL = Nothing
        Me.GComboUser.TabIndex = 1
        Me.GComboUser.Tabul = True
        Me.GComboUser.TextProportion = 0.2R
        Me.GComboUser.UpperLower = False
        Me.GComboUser.VisibleText = True
        '
        'GComboPaymentType
        '
        Me.GComboPaymentType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboPaymentType.BackColor = System.Drawing.SystemColors.Window
        Me.GComboPaymentType.BoundColumn = Nothing
        Me.GComboPaymentType.BoundText = ""
        Me.GComboPaymentType.DSN = Nothing
        Me.GComboPaymentType.FontSize = CType(10, Short)
        Me.GComboPaymentType.GEnabled = True
        Me.GComboPaymentType.ListField = Nothing
        Me.GComboPaymentType.Location = New System.Drawing.Point(229, 103)
        Me.GComboPaymentType.Mask = Nothing
        Me.GComboPaymentType.MaxLength = CType(5, Short)
        Me.GComboPaymentType.Name = "GComboPaymentType"
        Me.GComboPaymentType.SelectedIndex = -1
        Me.GComboPaymentType.Size = New System.Drawing.Size(587, 25)
        Me.GComboPaymentType.SQL = Nothing
        Me.GComboPaymentType.TabIndex = 5
        Me.GComboPaymentType.Tabul = True
        Me.GComboPaymentType.TextProportion = 0.2R
        Me.GComboPaymentType.UpperLower = False
        Me.GComboPaymentType.VisibleText = True
        '
        'GComboCashDeskModel
        '
        Me.GComboCashDeskModel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboCashDeskModel.BackColor = System.Drawing.SystemColors.Window
        Me.GComboCashDeskModel.BoundColumn = Nothing
        Me.GComboCashDeskModel.BoundText = ""
        Me.GComboCashDeskModel.DSN = Nothing
        Me.GComboCashDeskModel.FontSize = CType(10, Short)
        Me.GComboCashDeskModel.GEnabled = True
        Me.GComboCashDeskModel.ListField = Nothing
        Me.GComboCashDeskModel.Location = New System.Drawing.Point(229, 59)
        Me.GComboCashDeskModel.Mask = Nothing
        Me.GComboCashDeskModel.MaxLength = CType(5, Short)
        Me.GComboCashDeskModel.Name = "GComboCashDeskModel"
        Me.GComboCashDeskModel.SelectedIndex = -1
        Me.GComboCashDeskModel.Size = New System.Drawing.Size(587, 25)
        Me.GComboCashDeskModel.SQL = Nothing
        Me.GComboCashDeskModel.TabIndex = 3
        Me.GComboCashDeskModel.Tabul = True
        Me.GComboCashDeskModel.TextProportion = 0.2R
        Me.GComboCashDeskModel.UpperLower = False
        Me.GComboCashDeskModel.VisibleText = True
        '
        'lblCashDeskModel
        '
        Me.lblCashDeskModel.BackColor = System.Drawing.SystemColors.Control
        Me.lblCashDeskModel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCashDeskModel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCashDeskModel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCashDeskModel.Location = New System.Drawing.Point(12, 63)
        Me.lblCashDeskModel.Name = "lblCashDeskModel"
        Me.lblCashDeskModel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCashDeskModel.Size = New System.Drawing.Size(181, 16)
        Me.lblCashDeskModel.TabIndex = 2
        Me.lblCashDeskModel.Text = "Sale Profile:"
        '
        'lblPaymentType
        '
        Me.lblPaymentType.BackColor = System.Drawing.SystemColors.Control
        Me.lblPaymentType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPaymentType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPaymentType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPaymentType.Location = New System.Drawing.Point(12, 107)
        Me.lblPaymentType.Name = "lblPaymentType"
        Me.lblPaymentType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPaymentType.Size = New System.Drawing.Size(182, 16)
        Me.lblPaymentType.TabIndex = 4
        Me.lblPaymentType.Text = "Payment Type of Credit:"
        '
        'GComboCashPaymentType
        '
        Me.GComboCashPaymentType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboCashPaymentType.BackColor = System.Drawing.SystemColors.Window
        Me.GComboCashPaymentType.BoundColumn = Nothing
        Me.GComboCashPaymentType.BoundText = ""
        Me.GComboCashPaymentType.DSN = Nothing
        Me.GComboCashPaymentType.FontSize = CType(10, Short)
        Me.GComboCashPaymentType.GEnabled = True
        Me.GComboCashPaymentType.ListField = Nothing
        Me.GComboCashPaymentType.Location = New System.Drawing.Point(229, 147)
        Me.GComboCashPaymentType.Mask = Nothing
        Me.GComboCashPaymentType.MaxLength = CType(5, Short)
        Me.GComboCashPaymentType.Name = "GComboCashPaymentType"
        Me.GComboCashPaymentType.SelectedIndex = -1
        Me.GComboCashPaymentType.Size = New System.Drawing.Size(587, 25)
        Me.GComboCashPaymentType.SQL = Nothing
        Me.GComboCashPaymentType.TabIndex = 7
        Me.GComboCashPaymentType.Tabul = True
        Me.GComboCashPaymentType.TextProportion = 0.2R
        Me.GComboCashPaymentType.UpperLower = False
        Me.GComboCashPaymentType.VisibleText = True
        '
        'lblCashPaymentType
        '
        Me.lblCashPaymentType.BackColor = System.Drawing.SystemColors.Control
        Me.lblCashPaymentType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCashPaymentType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCashPaymentType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCashPaymentType.Location = New System.Drawing.Point(12, 151)
        Me.lblCashPaymentType.Name = "lblCashPaymentType"
        Me.lblCashPaymentType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCashPaymentType.Size = New System.Drawing.Size(181, 16)
        Me.lblCashPaymentType.TabIndex = 6
        Me.lblCashPaymentType.Text = "Payment Type of Coin:"
        '
        'mskStopCashDesk
        '
        Me.mskStopCashDesk.BackColor = System.Drawing.SystemColors.Window
        Me.mskStopCashDesk.BorderStyle = CType(1, Short)
        Me.mskStopCashDesk.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskStopCashDesk.FontBold = False
        Me.mskStopCashDesk.FontSize = CType(10, Short)
        Me.mskStopCashDesk.GEnabled = True
        Me.mskStopCashDesk.Location = New System.Drawing.Point(229, 189)
        Me.mskStopCashDesk.Mask = "##:##"
        Me.mskStopCashDesk.MaxLength = CType(0, Short)
        Me.mskStopCashDesk.Name = "mskStopCashDesk"
        Me.mskStopCashDesk.PasswordChar = Nothing
        Me.mskStopCashDesk.PromptInclude = True
        Me.mskStopCashDesk.Size = New System.Drawing.Size(62, 23)
        Me.mskStopCashDesk.TabIndex = 9
        Me.mskStopCashDesk.UpperLower = True
        '
        'lblStopCashDeskHour
        '
        Me.lblStopCashDeskHour.BackColor = System.Drawing.SystemColors.Control
        Me.lblStopCashDeskHour.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStopCashDeskHour.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStopCashDeskHour.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStopCashDeskHour.Location = New System.Drawing.Point(12, 192)
        Me.lblStopCashDeskHour.Name = "lblStopCashDeskHour"
        Me.lblStopCashDeskHour.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStopCashDeskHour.Size = New System.Drawing.Size(181, 16)
        Me.lblStopCashDeskHour.TabIndex = 8
        Me.lblStopCashDeskHour.Text = "Shift Closing Time:"
        '
        'chkAutomatSendOnDisk
        '
        Me.chkAutomatSendOnDisk.AutoSize = True
        Me.chkAutomatSendOnDisk.BackColor = System.Drawing.SystemColors.Control
        Me.chkAutomatSendOnDisk.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAutomatSendOnDisk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutomatSendOnDisk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAutomatSendOnDisk.Location = New System.Drawing.Point(12, 234)
        Me.chkAutomatSendOnDisk.Name = "chkAutomatSendOnDisk"
        Me.chkAutomatSendOnDisk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAutomatSendOnDisk.Size = New System.Drawing.Size(284, 20)
        Me.chkAutomatSendOnDisk.TabIndex = 9
        Me.chkAutomatSendOnDisk.Text = "Automatic Shift Transfer per Removable Disk"
        Me.chkAutomatSendOnDisk.UseVisualStyleBackColor = False
        '
        'grpScheduling
        '
        Me.grpScheduling.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpScheduling.Controls.Add(Me.mskStartHour)
        Me.grpScheduling.Controls.Add(Me.lblStartHour)
        Me.grpScheduling.Controls.Add(Me.mskRestartHour)
        Me.grpScheduling.Controls.Add(Me.lblRestartHour)
        Me.grpScheduling.Controls.Add(Me.mskSendTransactions)
        Me.grpScheduling.Controls.Add(Me.lblSendTransactionsHour)
        Me.grpScheduling.Location = New System.Drawing.Point(831, 3)
        Me.grpScheduling.Name = "grpScheduling"
        Me.grpScheduling.Size = New System.Drawing.Size(294, 124)
        Me.grpScheduling.TabIndex = 1
        Me.grpScheduling.TabStop = False
        Me.grpScheduling.Text = "Scheduling"
        '
        'mskStartHour
        '
        Me.mskStartHour.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskStartHour.BackColor = System.Drawing.SystemColors.Window
        Me.mskStartHour.BorderStyle = CType(1, Short)
        Me.mskStartHour.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskStartHour.FontBold = False
        Me.mskStartHour.FontSize = CType(10, Short)
        Me.mskStartHour.GEnabled = True
        Me.mskStartHour.Location = New System.Drawing.Point(224, 17)
        Me.mskStartHour.Mask = "##:##"
        Me.mskStartHour.MaxLength = CType(0, Short)
        Me.mskStartHour.Name = "mskStartHour"
        Me.mskStartHour.PasswordChar = Nothing
        Me.mskStartHour.PromptInclude = True
        Me.mskStartHour.Size = New System.Drawing.Size(63, 23)
        Me.mskStartHour.TabIndex = 1
        Me.mskStartHour.UpperLower = True
        '
        'lblStartHour
        '
        Me.lblStartHour.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStartHour.BackColor = System.Drawing.SystemColors.Control
        Me.lblStartHour.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStartHour.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartHour.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartHour.Location = New System.Drawing.Point(7, 22)
        Me.lblStartHour.Name = "lblStartHour"
        Me.lblStartHour.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStartHour.Size = New System.Drawing.Size(181, 16)
        Me.lblStartHour.TabIndex = 0
        Me.lblStartHour.Text = "Start Time:"
        '
        'mskRestartHour
        '
        Me.mskRestartHour.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskRestartHour.BackColor = System.Drawing.SystemColors.Window
        Me.mskRestartHour.BorderStyle = CType(1, Short)
        Me.mskRestartHour.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskRestartHour.FontBold = False
        Me.mskRestartHour.FontSize = CType(10, Short)
        Me.mskRestartHour.GEnabled = True
        Me.mskRestartHour.Location = New System.Drawing.Point(224, 56)
        Me.mskRestartHour.Mask = "##:##"
        Me.mskRestartHour.MaxLength = CType(0, Short)
        Me.mskRestartHour.Name = "mskRestartHour"
        Me.mskRestartHour.PasswordChar = Nothing
        Me.mskRestartHour.PromptInclude = True
        Me.mskRestartHour.Size = New System.Drawing.Size(63, 23)
        Me.mskRestartHour.TabIndex = 3
        Me.mskRestartHour.UpperLower = True
        '
        'lblRestartHour
        '
        Me.lblRestartHour.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRestartHour.BackColor = System.Drawing.SystemColors.Control
        Me.lblRestartHour.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRestartHour.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRestartHour.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRestartHour.Location = New System.Drawing.Point(7, 61)
        Me.lblRestartHour.Name = "lblRestartHour"
        Me.lblRestartHour.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRestartHour.Size = New System.Drawing.Size(181, 16)
        Me.lblRestartHour.TabIndex = 2
        Me.lblRestartHour.Text = "Shut Down Time:"
        '
        'mskSendTransactions
        '
        Me.mskSendTransactions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskSendTransactions.BackColor = System.Drawing.SystemColors.Window
        Me.mskSendTransactions.BorderStyle = CType(1, Short)
        Me.mskSendTransactions.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskSendTransactions.FontBold = False
        Me.mskSendTransactions.FontSize = CType(10, Short)
        Me.mskSendTransactions.GEnabled = True
        Me.mskSendTransactions.Location = New System.Drawing.Point(224, 93)
        Me.mskSendTransactions.Mask = "##:##"
        Me.mskSendTransactions.MaxLength = CType(0, Short)
        Me.mskSendTransactions.Name = "mskSendTransactions"
        Me.mskSendTransactions.PasswordChar = Nothing
        Me.mskSendTransactions.PromptInclude = True
        Me.mskSendTransactions.Size = New System.Drawing.Size(63, 23)
        Me.mskSendTransactions.TabIndex = 5
        Me.mskSendTransactions.UpperLower = True
        '
        'lblSendTransactionsHour
        '
        Me.lblSendTransactionsHour.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSendTransactionsHour.BackColor = System.Drawing.SystemColors.Control
        Me.lblSendTransactionsHour.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSendTransactionsHour.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSendTransactionsHour.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSendTransactionsHour.Location = New System.Drawing.Point(7, 98)
        Me.lblSendTransactionsHour.Name = "lblSendTransactionsHour"
        Me.lblSendTransactionsHour.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSendTransactionsHour.Size = New System.Drawing.Size(181, 16)
        Me.lblSendTransactionsHour.TabIndex = 4
        Me.lblSendTransactionsHour.Text = "Collect Time:"
        '
        'grpVendingMachineOptions
        '
        Me.grpVendingMachineOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpVendingMachineOptions.BackColor = System.Drawing.SystemColors.Control
        Me.grpVendingMachineOptions.Controls.Add(Me.GComboExtensionPriceGroup)
        Me.grpVendingMachineOptions.Controls.Add(Me.chkAExtensionEnabled)
        Me.grpVendingMachineOptions.Controls.Add(Me.GComboReloadPriceGroup)
        Me.grpVendingMachineOptions.Controls.Add(Me.grpProductSelection)
        Me.grpVendingMachineOptions.Controls.Add(Me.lblExtensionPriceGroup)
        Me.grpVendingMachineOptions.Controls.Add(Me.chkAReloadEnabled)
        Me.grpVendingMachineOptions.Controls.Add(Me.lblReloadPriceGroup)
        Me.grpVendingMachineOptions.Controls.Add(Me.chkReceiptRequired)
        Me.grpVendingMachineOptions.Controls.Add(Me.chkForceDeposit)
        Me.grpVendingMachineOptions.Controls.Add(Me.lblChangeValidityHour)
        Me.grpVendingMachineOptions.Controls.Add(Me.chkDisplayTermAmount)
        Me.grpVendingMachineOptions.Controls.Add(Me.mskChangeValidity)
        Me.grpVendingMachineOptions.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpVendingMachineOptions.Location = New System.Drawing.Point(6, 300)
        Me.grpVendingMachineOptions.Name = "grpVendingMachineOptions"
        Me.grpVendingMachineOptions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.grpVendingMachineOptions.Size = New System.Drawing.Size(1122, 181)
        Me.grpVendingMachineOptions.TabIndex = 3
        Me.grpVendingMachineOptions.TabStop = False
        Me.grpVendingMachineOptions.Text = "Vending Machine Options"
        Me.grpVendingMachineOptions.UseCompatibleTextRendering = True
        '
        'GComboExtensionPriceGroup
        '
        Me.GComboExtensionPriceGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboExtensionPriceGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboExtensionPriceGroup.FontSize = CType(10, Short)
        Me.GComboExtensionPriceGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboExtensionPriceGroup.GEnabled = True
        Me.GComboExtensionPriceGroup.Location = New System.Drawing.Point(435, 148)
        Me.GComboExtensionPriceGroup.Mask = Nothing
        Me.GComboExtensionPriceGroup.MaxLength = CType(5, Short)
        Me.GComboExtensionPriceGroup.Name = "GComboExtensionPriceGroup"
        Me.GComboExtensionPriceGroup.SelectedIndex = -1
        Me.GComboExtensionPriceGroup.SelectedItem = Nothing
        Me.GComboExtensionPriceGroup.Size = New System.Drawing.Size(681, 25)
        Me.GComboExtensionPriceGroup.TabIndex = 10
        Me.GComboExtensionPriceGroup.Tabul = True
        Me.GComboExtensionPriceGroup.TextProportion = 0.2R
        Me.GComboExtensionPriceGroup.UpperLower = False
        Me.GComboExtensionPriceGroup.VisibleText = True
        '
        'chkAExtensionEnabled
        '
        Me.chkAExtensionEnabled.AutoSize = True
        Me.chkAExtensionEnabled.Location = New System.Drawing.Point(12, 150)
        Me.chkAExtensionEnabled.Name = "chkAExtensionEnabled"
        Me.chkAExtensionEnabled.Size = New System.Drawing.Size(81, 20)
        Me.chkAExtensionEnabled.TabIndex = 8
        Me.chkAExtensionEnabled.Text = "Extension"
        Me.chkAExtensionEnabled.UseVisualStyleBackColor = True
        '
        'GComboReloadPriceGroup
        '
        Me.GComboReloadPriceGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboReloadPriceGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboReloadPriceGroup.FontSize = CType(10, Short)
        Me.GComboReloadPriceGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboReloadPriceGroup.GEnabled = True
        Me.GComboReloadPriceGroup.Location = New System.Drawing.Point(435, 122)
        Me.GComboReloadPriceGroup.Mask = Nothing
        Me.GComboReloadPriceGroup.MaxLength = CType(5, Short)
        Me.GComboReloadPriceGroup.Name = "GComboReloadPriceGroup"
        Me.GComboReloadPriceGroup.SelectedIndex = -1
        Me.GComboReloadPriceGroup.SelectedItem = Nothing
        Me.GComboReloadPriceGroup.Size = New System.Drawing.Size(681, 25)
        Me.GComboReloadPriceGroup.TabIndex = 7
        Me.GComboReloadPriceGroup.Tabul = True
        Me.GComboReloadPriceGroup.TextProportion = 0.2R
        Me.GComboReloadPriceGroup.UpperLower = False
        Me.GComboReloadPriceGroup.VisibleText = True
        '
        'grpProductSelection
        '
        Me.grpProductSelection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpProductSelection.Controls.Add(Me.optAutomatDisplayModeSingle)
        Me.grpProductSelection.Controls.Add(Me.optAutomatDisplayMode3Screen)
        Me.grpProductSelection.Controls.Add(Me.optAutomatDisplayMode4Screen)
        Me.grpProductSelection.Location = New System.Drawing.Point(435, 18)
        Me.grpProductSelection.Name = "grpProductSelection"
        Me.grpProductSelection.Size = New System.Drawing.Size(681, 93)
        Me.grpProductSelection.TabIndex = 11
        Me.grpProductSelection.TabStop = False
        Me.grpProductSelection.Text = "Product Selection"
        '
        'optAutomatDisplayModeSingle
        '
        Me.optAutomatDisplayModeSingle.AutoSize = True
        Me.optAutomatDisplayModeSingle.Location = New System.Drawing.Point(12, 25)
        Me.optAutomatDisplayModeSingle.Name = "optAutomatDisplayModeSingle"
        Me.optAutomatDisplayModeSingle.Size = New System.Drawing.Size(77, 20)
        Me.optAutomatDisplayModeSingle.TabIndex = 0
        Me.optAutomatDisplayModeSingle.TabStop = True
        Me.optAutomatDisplayModeSingle.Text = "1 Screen"
        Me.optAutomatDisplayModeSingle.UseVisualStyleBackColor = True
        '
        'optAutomatDisplayMode3Screen
        '
        Me.optAutomatDisplayMode3Screen.AutoSize = True
        Me.optAutomatDisplayMode3Screen.Location = New System.Drawing.Point(12, 45)
        Me.optAutomatDisplayMode3Screen.Name = "optAutomatDisplayMode3Screen"
        Me.optAutomatDisplayMode3Screen.Size = New System.Drawing.Size(83, 20)
        Me.optAutomatDisplayMode3Screen.TabIndex = 1
        Me.optAutomatDisplayMode3Screen.TabStop = True
        Me.optAutomatDisplayMode3Screen.Text = "2 Screens"
        Me.optAutomatDisplayMode3Screen.UseVisualStyleBackColor = True
        '
        'optAutomatDisplayMode4Screen
        '
        Me.optAutomatDisplayMode4Screen.AutoSize = True
        Me.optAutomatDisplayMode4Screen.Location = New System.Drawing.Point(12, 65)
        Me.optAutomatDisplayMode4Screen.Name = "optAutomatDisplayMode4Screen"
        Me.optAutomatDisplayMode4Screen.Size = New System.Drawing.Size(83, 20)
        Me.optAutomatDisplayMode4Screen.TabIndex = 2
        Me.optAutomatDisplayMode4Screen.TabStop = True
        Me.optAutomatDisplayMode4Screen.Text = "3 Screens"
        Me.optAutomatDisplayMode4Screen.UseVisualStyleBackColor = True
        '
        'lblExtensionPriceGroup
        '
        Me.lblExtensionPriceGroup.AutoSize = True
        Me.lblExtensionPriceGroup.BackColor = System.Drawing.SystemColors.Control
        Me.lblExtensionPriceGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblExtensionPriceGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExtensionPriceGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblExtensionPriceGroup.Location = New System.Drawing.Point(236, 152)
        Me.lblExtensionPriceGroup.Name = "lblExtensionPriceGroup"
        Me.lblExtensionPriceGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblExtensionPriceGroup.Size = New System.Drawing.Size(89, 16)
        Me.lblExtensionPriceGroup.TabIndex = 9
        Me.lblExtensionPriceGroup.Text = "Price Catgory:"
        '
        'chkAReloadEnabled
        '
        Me.chkAReloadEnabled.AutoSize = True
        Me.chkAReloadEnabled.Location = New System.Drawing.Point(12, 124)
        Me.chkAReloadEnabled.Name = "chkAReloadEnabled"
        Me.chkAReloadEnabled.Size = New System.Drawing.Size(111, 20)
        Me.chkAReloadEnabled.TabIndex = 5
        Me.chkAReloadEnabled.Text = "Sale with Card"
        Me.chkAReloadEnabled.UseVisualStyleBackColor = True
        '
        'lblReloadPriceGroup
        '
        Me.lblReloadPriceGroup.AutoSize = True
        Me.lblReloadPriceGroup.BackColor = System.Drawing.SystemColors.Control
        Me.lblReloadPriceGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblReloadPriceGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReloadPriceGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReloadPriceGroup.Location = New System.Drawing.Point(236, 126)
        Me.lblReloadPriceGroup.Name = "lblReloadPriceGroup"
        Me.lblReloadPriceGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblReloadPriceGroup.Size = New System.Drawing.Size(96, 16)
        Me.lblReloadPriceGroup.TabIndex = 6
        Me.lblReloadPriceGroup.Text = "Price Category:"
        '
        'chkReceiptRequired
        '
        Me.chkReceiptRequired.BackColor = System.Drawing.SystemColors.Control
        Me.chkReceiptRequired.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkReceiptRequired.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkReceiptRequired.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkReceiptRequired.Location = New System.Drawing.Point(12, 98)
        Me.chkReceiptRequired.Name = "chkReceiptRequired"
        Me.chkReceiptRequired.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkReceiptRequired.Size = New System.Drawing.Size(306, 20)
        Me.chkReceiptRequired.TabIndex = 4
        Me.chkReceiptRequired.Text = "No Receipt Authorized"
        Me.chkReceiptRequired.UseVisualStyleBackColor = False
        '
        'chkForceDeposit
        '
        Me.chkForceDeposit.BackColor = System.Drawing.SystemColors.Control
        Me.chkForceDeposit.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkForceDeposit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkForceDeposit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkForceDeposit.Location = New System.Drawing.Point(12, 47)
        Me.chkForceDeposit.Name = "chkForceDeposit"
        Me.chkForceDeposit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkForceDeposit.Size = New System.Drawing.Size(306, 19)
        Me.chkForceDeposit.TabIndex = 2
        Me.chkForceDeposit.Text = "Deposit Tickets"
        Me.chkForceDeposit.UseVisualStyleBackColor = False
        '
        'lblChangeValidityHour
        '
        Me.lblChangeValidityHour.BackColor = System.Drawing.SystemColors.Control
        Me.lblChangeValidityHour.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblChangeValidityHour.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChangeValidityHour.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblChangeValidityHour.Location = New System.Drawing.Point(12, 24)
        Me.lblChangeValidityHour.Name = "lblChangeValidityHour"
        Me.lblChangeValidityHour.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblChangeValidityHour.Size = New System.Drawing.Size(181, 16)
        Me.lblChangeValidityHour.TabIndex = 0
        Me.lblChangeValidityHour.Text = "Sale for Tomorrow from:"
        '
        'chkDisplayTermAmount
        '
        Me.chkDisplayTermAmount.BackColor = System.Drawing.SystemColors.Control
        Me.chkDisplayTermAmount.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDisplayTermAmount.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDisplayTermAmount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDisplayTermAmount.Location = New System.Drawing.Point(12, 72)
        Me.chkDisplayTermAmount.Name = "chkDisplayTermAmount"
        Me.chkDisplayTermAmount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDisplayTermAmount.Size = New System.Drawing.Size(306, 20)
        Me.chkDisplayTermAmount.TabIndex = 3
        Me.chkDisplayTermAmount.Text = "Display Amount on Credit"
        Me.chkDisplayTermAmount.UseVisualStyleBackColor = False
        '
        'mskChangeValidity
        '
        Me.mskChangeValidity.BackColor = System.Drawing.SystemColors.Window
        Me.mskChangeValidity.BorderStyle = CType(1, Short)
        Me.mskChangeValidity.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskChangeValidity.FontBold = False
        Me.mskChangeValidity.FontSize = CType(10, Short)
        Me.mskChangeValidity.GEnabled = True
        Me.mskChangeValidity.Location = New System.Drawing.Point(229, 22)
        Me.mskChangeValidity.Mask = "##:##"
        Me.mskChangeValidity.MaxLength = CType(0, Short)
        Me.mskChangeValidity.Name = "mskChangeValidity"
        Me.mskChangeValidity.PasswordChar = Nothing
        Me.mskChangeValidity.PromptInclude = True
        Me.mskChangeValidity.Size = New System.Drawing.Size(62, 23)
        Me.mskChangeValidity.TabIndex = 1
        Me.mskChangeValidity.UpperLower = True
        '
        'grpPaylaterOptions
        '
        Me.grpPaylaterOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpPaylaterOptions.Controls.Add(Me.lblPayLaterFilter)
        Me.grpPaylaterOptions.Controls.Add(Me.GComboPayLaterFilter)
        Me.grpPaylaterOptions.Controls.Add(Me.chkAPayLaterEnabled)
        Me.grpPaylaterOptions.Location = New System.Drawing.Point(6, 490)
        Me.grpPaylaterOptions.Name = "grpPaylaterOptions"
        Me.grpPaylaterOptions.Size = New System.Drawing.Size(1121, 49)
        Me.grpPaylaterOptions.TabIndex = 4
        Me.grpPaylaterOptions.TabStop = False
        Me.grpPaylaterOptions.Text = "Paylater Options"
        '
        'lblPayLaterFilter
        '
        Me.lblPayLaterFilter.AutoSize = True
        Me.lblPayLaterFilter.BackColor = System.Drawing.SystemColors.Control
        Me.lblPayLaterFilter.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPayLaterFilter.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPayLaterFilter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPayLaterFilter.Location = New System.Drawing.Point(236, 21)
        Me.lblPayLaterFilter.Name = "lblPayLaterFilter"
        Me.lblPayLaterFilter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPayLaterFilter.Size = New System.Drawing.Size(111, 16)
        Me.lblPayLaterFilter.TabIndex = 1
        Me.lblPayLaterFilter.Text = "Products Allowed:"
        '
        'GComboPayLaterFilter
        '
        Me.GComboPayLaterFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboPayLaterFilter.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboPayLaterFilter.FontSize = CType(10, Short)
        Me.GComboPayLaterFilter.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboPayLaterFilter.GEnabled = True
        Me.GComboPayLaterFilter.Location = New System.Drawing.Point(435, 17)
        Me.GComboPayLaterFilter.Mask = Nothing
        Me.GComboPayLaterFilter.MaxLength = CType(5, Short)
        Me.GComboPayLaterFilter.Name = "GComboPayLaterFilter"
        Me.GComboPayLaterFilter.SelectedIndex = -1
        Me.GComboPayLaterFilter.SelectedItem = Nothing
        Me.GComboPayLaterFilter.Size = New System.Drawing.Size(680, 25)
        Me.GComboPayLaterFilter.TabIndex = 2
        Me.GComboPayLaterFilter.Tabul = True
        Me.GComboPayLaterFilter.TextProportion = 0.2R
        Me.GComboPayLaterFilter.UpperLower = False
        Me.GComboPayLaterFilter.VisibleText = True
        '
        'chkAPayLaterEnabled
        '
        Me.chkAPayLaterEnabled.AutoSize = True
        Me.chkAPayLaterEnabled.Location = New System.Drawing.Point(12, 19)
        Me.chkAPayLaterEnabled.Name = "chkAPayLaterEnabled"
        Me.chkAPayLaterEnabled.Size = New System.Drawing.Size(73, 20)
        Me.chkAPayLaterEnabled.TabIndex = 0
        Me.chkAPayLaterEnabled.Text = "Paylater"
        Me.chkAPayLaterEnabled.UseVisualStyleBackColor = True
        '
        '_SSTab1_TabPage2
        '
        Me._SSTab1_TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me._SSTab1_TabPage2.Controls.Add(Me.grpBoxTab2)
        Me._SSTab1_TabPage2.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
        Me._SSTab1_TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me._SSTab1_TabPage2.Size = New System.Drawing.Size(1131, 604)
        Me._SSTab1_TabPage2.TabIndex = 2
        Me._SSTab1_TabPage2.Text = "Tab 2"
        '
        'grpBoxTab2
        '
        Me.grpBoxTab2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpBoxTab2.Controls.Add(Me.cmdDel)
        Me.grpBoxTab2.Controls.Add(Me.cmdAdd)
        Me.grpBoxTab2.Controls.Add(Me.LstSaleProfDst)
        Me.grpBoxTab2.Controls.Add(Me.lstSaleProfSrc)
        Me.grpBoxTab2.Location = New System.Drawing.Point(6, 6)
        Me.grpBoxTab2.Name = "grpBoxTab2"
        Me.grpBoxTab2.Size = New System.Drawing.Size(1119, 470)
        Me.grpBoxTab2.TabIndex = 1
        Me.grpBoxTab2.TabStop = False
        Me.grpBoxTab2.Text = "GroupBox1"
        '
        'cmdDel
        '
        Me.cmdDel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdDel.Location = New System.Drawing.Point(517, 119)
        Me.cmdDel.Name = "cmdDel"
        Me.cmdDel.Size = New System.Drawing.Size(79, 23)
        Me.cmdDel.TabIndex = 3
        Me.cmdDel.Text = "<<"
        Me.cmdDel.UseVisualStyleBackColor = True
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdAdd.Location = New System.Drawing.Point(517, 90)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(79, 23)
        Me.cmdAdd.TabIndex = 2
        Me.cmdAdd.Text = ">>"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'LstSaleProfDst
        '
        Me.LstSaleProfDst.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LstSaleProfDst.FormattingEnabled = True
        Me.LstSaleProfDst.ItemHeight = 16
        Me.LstSaleProfDst.Location = New System.Drawing.Point(632, 22)
        Me.LstSaleProfDst.Name = "LstSaleProfDst"
        Me.LstSaleProfDst.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.LstSaleProfDst.Size = New System.Drawing.Size(478, 388)
        Me.LstSaleProfDst.TabIndex = 1
        '
        'lstSaleProfSrc
        '
        Me.lstSaleProfSrc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstSaleProfSrc.FormattingEnabled = True
        Me.lstSaleProfSrc.ItemHeight = 16
        Me.lstSaleProfSrc.Location = New System.Drawing.Point(7, 22)
        Me.lstSaleProfSrc.Name = "lstSaleProfSrc"
        Me.lstSaleProfSrc.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstSaleProfSrc.Size = New System.Drawing.Size(478, 388)
        Me.lstSaleProfSrc.TabIndex = 0
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(897, 708)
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
        Me.cmdCancel.Location = New System.Drawing.Point(984, 708)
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
        Me.cmdHelp.Location = New System.Drawing.Point(1070, 708)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 4
        Me.cmdHelp.Text = "A&ide"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'lblCodeValue
        '
        Me.lblCodeValue.AutoSize = True
        Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCodeValue.Location = New System.Drawing.Point(245, 24)
        Me.lblCodeValue.Name = "lblCodeValue"
        Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodeValue.Size = New System.Drawing.Size(39, 16)
        Me.lblCodeValue.TabIndex = 3
        Me.lblCodeValue.Text = "code"
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCode.Location = New System.Drawing.Point(22, 24)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCode.Size = New System.Drawing.Size(46, 16)
        Me.lblCode.TabIndex = 0
        Me.lblCode.Text = "&Code :"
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
        Me.mskCode.Location = New System.Drawing.Point(239, 22)
        Me.mskCode.Mask = "99"
        Me.mskCode.MaxLength = CType(0, Short)
        Me.mskCode.Name = "mskCode"
        Me.mskCode.PasswordChar = Nothing
        Me.mskCode.PromptInclude = False
        Me.mskCode.Size = New System.Drawing.Size(63, 23)
        Me.mskCode.TabIndex = 1
        Me.mskCode.UpperLower = False
        '
        'picCashDesk
        '
        Me.picCashDesk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picCashDesk.Cursor = System.Windows.Forms.Cursors.Default
        Me.picCashDesk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picCashDesk.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picCashDesk.Image = CType(resources.GetObject("picCashDesk.Image"), System.Drawing.Image)
        Me.picCashDesk.Location = New System.Drawing.Point(1088, 18)
        Me.picCashDesk.Name = "picCashDesk"
        Me.picCashDesk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picCashDesk.Size = New System.Drawing.Size(32, 32)
        Me.picCashDesk.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picCashDesk.TabIndex = 4
        Me.picCashDesk.TabStop = False
        '
        'fraId
        '
        Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraId.BackColor = System.Drawing.SystemColors.Control
        Me.fraId.Controls.Add(Me.picCashDesk)
        Me.fraId.Controls.Add(Me.mskCode)
        Me.fraId.Controls.Add(Me.lblCode)
        Me.fraId.Controls.Add(Me.lblCodeValue)
        Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraId.Location = New System.Drawing.Point(11, 0)
        Me.fraId.Name = "fraId"
        Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraId.Size = New System.Drawing.Size(1131, 59)
        Me.fraId.TabIndex = 0
        Me.fraId.TabStop = False
        Me.fraId.Text = "Identification"
        Me.fraId.UseCompatibleTextRendering = True
        '
        'mdiCashDesk
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(1154, 747)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.fraId)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 32)
        Me.MinimumSize = New System.Drawing.Size(895, 619)
        Me.Name = "mdiCashDesk"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "mdiCashDesk"
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me._SSTab1_TabPage0.PerformLayout()
        CType(Me.GComboBoxSiteProfile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraFeatures.ResumeLayout(False)
        Me.fraFeatures.PerformLayout()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboCDType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboGeo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskLockKey, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraTrans.ResumeLayout(False)
        Me.fraTrans.PerformLayout()
        CType(Me.GComboDG, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboACC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboPartAccInv, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.grpLanguages.ResumeLayout(False)
        Me.grpShiftParameters.ResumeLayout(False)
        Me.grpShiftParameters.PerformLayout()
        CType(Me.GComboUser, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboPaymentType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboCashDeskModel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboCashPaymentType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskStopCashDesk, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpScheduling.ResumeLayout(False)
        CType(Me.mskStartHour, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskRestartHour, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskSendTransactions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpVendingMachineOptions.ResumeLayout(False)
        Me.grpVendingMachineOptions.PerformLayout()
        CType(Me.GComboExtensionPriceGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboReloadPriceGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpProductSelection.ResumeLayout(False)
        Me.grpProductSelection.PerformLayout()
        CType(Me.mskChangeValidity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpPaylaterOptions.ResumeLayout(False)
        Me.grpPaylaterOptions.PerformLayout()
        CType(Me.GComboPayLaterFilter, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage2.ResumeLayout(False)
        Me.grpBoxTab2.ResumeLayout(False)
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCashDesk, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraId.ResumeLayout(False)
        Me.fraId.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class

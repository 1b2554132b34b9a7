Partial Class mdiPrintingFormat
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiPrintingFormat))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.mskHeight = New GXMask.GMask()
        Me.mskWidth = New GXMask.GMask()
        Me.GEcboOPOSUsage = New GXECombo.GECombo()
        Me.chkOPOSUsage = New GXCheckBox.GCheckBox()
        Me.lblOPOSUsage = New System.Windows.Forms.Label()
        Me.lblWidth = New System.Windows.Forms.Label()
        Me.lblPrinter = New System.Windows.Forms.Label()
        Me.lblHeight = New System.Windows.Forms.Label()
        Me.lblSupport = New System.Windows.Forms.Label()
        Me.lblLabel = New System.Windows.Forms.Label()
        Me.mskLabel = New GXMask.GMask()
        Me.GComboSupport = New GXComboBox.GComboBox()
        Me.GComboPrinter = New GXCombo.GCombo()
        Me.chkPrinter = New GXCheckBox.GCheckBox()
        Me.chkHeight = New GXCheckBox.GCheckBox()
        Me.chkWidth = New GXCheckBox.GCheckBox()
        Me.chkSupport = New GXCheckBox.GCheckBox()
        Me.GComboUndefine = New System.Windows.Forms.ComboBox()
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblBack1 = New System.Windows.Forms.Label()
        Me.lstDispo = New System.Windows.Forms.ListBox()
        Me.cmdSelectAll = New System.Windows.Forms.Button()
        Me.cmdSelect = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Picture2 = New System.Windows.Forms.PictureBox()
        Me.lblBack2 = New System.Windows.Forms.Label()
        Me.lstSelect = New System.Windows.Forms.ListBox()
        Me.cmdUnselectAll = New System.Windows.Forms.Button()
        Me.cmdUnselect = New System.Windows.Forms.Button()
        Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
        Me.lstText = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.cmdCopyText = New System.Windows.Forms.Button()
        Me.cmdNewText = New System.Windows.Forms.Button()
        Me.cmdDeleteText = New System.Windows.Forms.Button()
        Me.cmdInsertText = New System.Windows.Forms.Button()
        Me._SSTab1_TabPage3 = New System.Windows.Forms.TabPage()
        Me.lstBarCode = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.cmdInsertBarCode = New System.Windows.Forms.Button()
        Me.cmdDeleteBarCode = New System.Windows.Forms.Button()
        Me.cmdNewBarCode = New System.Windows.Forms.Button()
        Me.cmdCopyBarCode = New System.Windows.Forms.Button()
        Me._SSTab1_TabPage4 = New System.Windows.Forms.TabPage()
        Me.lstPicture = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.cmdInsertPicture = New System.Windows.Forms.Button()
        Me.cmdDeletePicture = New System.Windows.Forms.Button()
        Me.cmdNewPicture = New System.Windows.Forms.Button()
        Me.cmdCopyPicture = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.fraId = New System.Windows.Forms.GroupBox()
        Me.lblCompanyCodeValue = New System.Windows.Forms.Label()
        Me.lblCompanyCode = New System.Windows.Forms.Label()
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.lstCodes = New System.Windows.Forms.ListBox()
        Me.lblCodeValue = New System.Windows.Forms.Label()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.lblCodes = New System.Windows.Forms.Label()
        Me.panelValidationButtons = New System.Windows.Forms.FlowLayoutPanel()
        Me.chkPreview = New System.Windows.Forms.CheckBox()
        Me.cmdTest = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.pictPreview = New System.Windows.Forms.PictureBox()
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        CType(Me.mskHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GEcboOPOSUsage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboSupport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboPrinter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage2.SuspendLayout()
        CType(Me.lstText, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage3.SuspendLayout()
        CType(Me.lstBarCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage4.SuspendLayout()
        CType(Me.lstPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraId.SuspendLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelValidationButtons.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.pictPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(405, 3)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 7
        Me.cmdHelp.TabStop = False
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage3)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage4)
        Me.SSTab1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(0, 0)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(823, 364)
        Me.SSTab1.TabIndex = 1
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.mskHeight)
        Me._SSTab1_TabPage0.Controls.Add(Me.mskWidth)
        Me._SSTab1_TabPage0.Controls.Add(Me.GEcboOPOSUsage)
        Me._SSTab1_TabPage0.Controls.Add(Me.chkOPOSUsage)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblOPOSUsage)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblWidth)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblPrinter)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblHeight)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblSupport)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.mskLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.GComboSupport)
        Me._SSTab1_TabPage0.Controls.Add(Me.GComboPrinter)
        Me._SSTab1_TabPage0.Controls.Add(Me.chkPrinter)
        Me._SSTab1_TabPage0.Controls.Add(Me.chkHeight)
        Me._SSTab1_TabPage0.Controls.Add(Me.chkWidth)
        Me._SSTab1_TabPage0.Controls.Add(Me.chkSupport)
        Me._SSTab1_TabPage0.Controls.Add(Me.GComboUndefine)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(815, 338)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "&Caractéristiks"
        '
        'mskHeight
        '
        Me.mskHeight.BackColor = System.Drawing.SystemColors.Window
        Me.mskHeight.BorderStyle = CType(1, Short)
        Me.mskHeight.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskHeight.FontBold = False
        Me.mskHeight.FontSize = CType(10, Short)
        Me.mskHeight.GEnabled = True
        Me.mskHeight.Location = New System.Drawing.Point(203, 112)
        Me.mskHeight.Mask = "9999"
        Me.mskHeight.MaxLength = CType(0, Short)
        Me.mskHeight.Name = "mskHeight"
        Me.mskHeight.PasswordChar = Nothing
        Me.mskHeight.PromptInclude = False
        Me.mskHeight.Size = New System.Drawing.Size(50, 23)
        Me.mskHeight.TabIndex = 5
        Me.mskHeight.UpperLower = False
        '
        'mskWidth
        '
        Me.mskWidth.BackColor = System.Drawing.SystemColors.Window
        Me.mskWidth.BorderStyle = CType(1, Short)
        Me.mskWidth.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskWidth.FontBold = False
        Me.mskWidth.FontSize = CType(10, Short)
        Me.mskWidth.GEnabled = True
        Me.mskWidth.Location = New System.Drawing.Point(203, 77)
        Me.mskWidth.Mask = "9999"
        Me.mskWidth.MaxLength = CType(0, Short)
        Me.mskWidth.Name = "mskWidth"
        Me.mskWidth.PasswordChar = Nothing
        Me.mskWidth.PromptInclude = False
        Me.mskWidth.Size = New System.Drawing.Size(50, 23)
        Me.mskWidth.TabIndex = 3
        Me.mskWidth.UpperLower = False
        '
        'GEcboOPOSUsage
        '
        Me.GEcboOPOSUsage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GEcboOPOSUsage.BoundText = ""
        Me.GEcboOPOSUsage.DatabaseName = Nothing
        Me.GEcboOPOSUsage.Domain = "0"
        Me.GEcboOPOSUsage.EmptyAllowed = True
        Me.GEcboOPOSUsage.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GEcboOPOSUsage.FontSize = 10
        Me.GEcboOPOSUsage.GEnabled = True
        Me.GEcboOPOSUsage.Language = Nothing
        Me.GEcboOPOSUsage.Location = New System.Drawing.Point(203, 232)
        Me.GEcboOPOSUsage.Name = "GEcboOPOSUsage"
        Me.GEcboOPOSUsage.Size = New System.Drawing.Size(570, 24)
        Me.GEcboOPOSUsage.TabIndex = 53
        '
        'chkOPOSUsage
        '
        Me.chkOPOSUsage.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkOPOSUsage.ImageIndex = 0
        Me.chkOPOSUsage.Location = New System.Drawing.Point(19, 236)
        Me.chkOPOSUsage.Name = "chkOPOSUsage"
        Me.chkOPOSUsage.RedGreenMode = True
        Me.chkOPOSUsage.Size = New System.Drawing.Size(16, 16)
        Me.chkOPOSUsage.TabIndex = 52
        '
        'lblOPOSUsage
        '
        Me.lblOPOSUsage.AutoSize = True
        Me.lblOPOSUsage.Location = New System.Drawing.Point(54, 236)
        Me.lblOPOSUsage.Name = "lblOPOSUsage"
        Me.lblOPOSUsage.Size = New System.Drawing.Size(80, 16)
        Me.lblOPOSUsage.TabIndex = 51
        Me.lblOPOSUsage.Text = "Usage OPOS"
        '
        'lblWidth
        '
        Me.lblWidth.AutoSize = True
        Me.lblWidth.BackColor = System.Drawing.SystemColors.Control
        Me.lblWidth.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWidth.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWidth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWidth.Location = New System.Drawing.Point(54, 80)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWidth.Size = New System.Drawing.Size(41, 16)
        Me.lblWidth.TabIndex = 2
        Me.lblWidth.Text = "Width"
        '
        'lblPrinter
        '
        Me.lblPrinter.AutoSize = True
        Me.lblPrinter.BackColor = System.Drawing.SystemColors.Control
        Me.lblPrinter.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPrinter.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrinter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPrinter.Location = New System.Drawing.Point(54, 158)
        Me.lblPrinter.Name = "lblPrinter"
        Me.lblPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPrinter.Size = New System.Drawing.Size(71, 16)
        Me.lblPrinter.TabIndex = 45
        Me.lblPrinter.Text = "Emettrice :"
        '
        'lblHeight
        '
        Me.lblHeight.AutoSize = True
        Me.lblHeight.BackColor = System.Drawing.SystemColors.Control
        Me.lblHeight.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHeight.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblHeight.Location = New System.Drawing.Point(54, 119)
        Me.lblHeight.Name = "lblHeight"
        Me.lblHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHeight.Size = New System.Drawing.Size(44, 16)
        Me.lblHeight.TabIndex = 46
        Me.lblHeight.Text = "Height"
        '
        'lblSupport
        '
        Me.lblSupport.AutoSize = True
        Me.lblSupport.BackColor = System.Drawing.SystemColors.Control
        Me.lblSupport.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSupport.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSupport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSupport.Location = New System.Drawing.Point(54, 197)
        Me.lblSupport.Name = "lblSupport"
        Me.lblSupport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSupport.Size = New System.Drawing.Size(62, 16)
        Me.lblSupport.TabIndex = 9
        Me.lblSupport.Text = "Support :"
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel.Location = New System.Drawing.Point(54, 41)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel.Size = New System.Drawing.Size(47, 16)
        Me.lblLabel.TabIndex = 50
        Me.lblLabel.Text = "Label :"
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
        Me.mskLabel.Location = New System.Drawing.Point(203, 38)
        Me.mskLabel.Mask = Nothing
        Me.mskLabel.MaxLength = CType(64, Short)
        Me.mskLabel.Name = "mskLabel"
        Me.mskLabel.PasswordChar = ""
        Me.mskLabel.PromptInclude = False
        Me.mskLabel.Size = New System.Drawing.Size(568, 23)
        Me.mskLabel.TabIndex = 49
        Me.mskLabel.UpperLower = True
        '
        'GComboSupport
        '
        Me.GComboSupport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboSupport.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboSupport.FontSize = CType(10, Short)
        Me.GComboSupport.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboSupport.GEnabled = True
        Me.GComboSupport.Location = New System.Drawing.Point(203, 193)
        Me.GComboSupport.Mask = Nothing
        Me.GComboSupport.MaxLength = CType(5, Short)
        Me.GComboSupport.Name = "GComboSupport"
        Me.GComboSupport.SelectedIndex = -1
        Me.GComboSupport.SelectedItem = Nothing
        Me.GComboSupport.Size = New System.Drawing.Size(570, 25)
        Me.GComboSupport.TabIndex = 10
        Me.GComboSupport.Tabul = True
        Me.GComboSupport.TextProportion = 0.14R
        Me.GComboSupport.UpperLower = False
        Me.GComboSupport.VisibleText = True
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
        Me.GComboPrinter.Location = New System.Drawing.Point(203, 154)
        Me.GComboPrinter.Mask = Nothing
        Me.GComboPrinter.MaxLength = CType(0, Short)
        Me.GComboPrinter.Name = "GComboPrinter"
        Me.GComboPrinter.SelectedIndex = -1
        Me.GComboPrinter.Size = New System.Drawing.Size(570, 25)
        Me.GComboPrinter.SQL = Nothing
        Me.GComboPrinter.TabIndex = 7
        Me.GComboPrinter.Tabul = True
        Me.GComboPrinter.TextProportion = 0.16R
        Me.GComboPrinter.UpperLower = True
        Me.GComboPrinter.VisibleText = False
        '
        'chkPrinter
        '
        Me.chkPrinter.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkPrinter.ImageIndex = 0
        Me.chkPrinter.Location = New System.Drawing.Point(19, 158)
        Me.chkPrinter.Name = "chkPrinter"
        Me.chkPrinter.RedGreenMode = True
        Me.chkPrinter.Size = New System.Drawing.Size(16, 16)
        Me.chkPrinter.TabIndex = 6
        '
        'chkHeight
        '
        Me.chkHeight.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkHeight.ImageIndex = 0
        Me.chkHeight.Location = New System.Drawing.Point(19, 119)
        Me.chkHeight.Name = "chkHeight"
        Me.chkHeight.RedGreenMode = True
        Me.chkHeight.Size = New System.Drawing.Size(16, 16)
        Me.chkHeight.TabIndex = 4
        '
        'chkWidth
        '
        Me.chkWidth.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkWidth.ImageIndex = 0
        Me.chkWidth.Location = New System.Drawing.Point(19, 80)
        Me.chkWidth.Name = "chkWidth"
        Me.chkWidth.RedGreenMode = True
        Me.chkWidth.Size = New System.Drawing.Size(16, 16)
        Me.chkWidth.TabIndex = 1
        '
        'chkSupport
        '
        Me.chkSupport.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkSupport.ImageIndex = 0
        Me.chkSupport.Location = New System.Drawing.Point(19, 197)
        Me.chkSupport.Name = "chkSupport"
        Me.chkSupport.RedGreenMode = True
        Me.chkSupport.Size = New System.Drawing.Size(16, 16)
        Me.chkSupport.TabIndex = 8
        '
        'GComboUndefine
        '
        Me.GComboUndefine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboUndefine.BackColor = System.Drawing.SystemColors.Window
        Me.GComboUndefine.Cursor = System.Windows.Forms.Cursors.Default
        Me.GComboUndefine.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GComboUndefine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GComboUndefine.Location = New System.Drawing.Point(284, 193)
        Me.GComboUndefine.Name = "GComboUndefine"
        Me.GComboUndefine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GComboUndefine.Size = New System.Drawing.Size(487, 24)
        Me.GComboUndefine.TabIndex = 47
        '
        '_SSTab1_TabPage1
        '
        Me._SSTab1_TabPage1.Controls.Add(Me.TableLayoutPanel1)
        Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        Me._SSTab1_TabPage1.Size = New System.Drawing.Size(815, 338)
        Me._SSTab1_TabPage1.TabIndex = 1
        Me._SSTab1_TabPage1.Text = "&Backgrounds"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 167.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lstDispo, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.cmdSelectAll, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.cmdSelect, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel3, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lstSelect, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.cmdUnselectAll, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.cmdUnselect, 1, 4)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(4, 9)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 6
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 82.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 89.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(808, 326)
        Me.TableLayoutPanel1.TabIndex = 49
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblBack1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(314, 22)
        Me.Panel2.TabIndex = 9
        '
        'lblBack1
        '
        Me.lblBack1.AutoSize = True
        Me.lblBack1.BackColor = System.Drawing.SystemColors.Control
        Me.lblBack1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBack1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBack1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBack1.Location = New System.Drawing.Point(5, 3)
        Me.lblBack1.Name = "lblBack1"
        Me.lblBack1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBack1.Size = New System.Drawing.Size(95, 16)
        Me.lblBack1.TabIndex = 11
        Me.lblBack1.Text = "Fond de page :"
        '
        'lstDispo
        '
        Me.lstDispo.BackColor = System.Drawing.SystemColors.Window
        Me.lstDispo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstDispo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstDispo.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstDispo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstDispo.IntegralHeight = False
        Me.lstDispo.ItemHeight = 16
        Me.lstDispo.Location = New System.Drawing.Point(3, 31)
        Me.lstDispo.Name = "lstDispo"
        Me.lstDispo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TableLayoutPanel1.SetRowSpan(Me.lstDispo, 5)
        Me.lstDispo.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstDispo.Size = New System.Drawing.Size(314, 292)
        Me.lstDispo.Sorted = True
        Me.lstDispo.TabIndex = 12
        '
        'cmdSelectAll
        '
        Me.cmdSelectAll.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdSelectAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectAll.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelectAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectAll.Location = New System.Drawing.Point(323, 113)
        Me.cmdSelectAll.Name = "cmdSelectAll"
        Me.cmdSelectAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectAll.Size = New System.Drawing.Size(161, 27)
        Me.cmdSelectAll.TabIndex = 14
        Me.cmdSelectAll.Text = "Select &all"
        Me.cmdSelectAll.UseVisualStyleBackColor = True
        '
        'cmdSelect
        '
        Me.cmdSelect.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdSelect.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelect.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelect.Location = New System.Drawing.Point(323, 80)
        Me.cmdSelect.Name = "cmdSelect"
        Me.cmdSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelect.Size = New System.Drawing.Size(161, 27)
        Me.cmdSelect.TabIndex = 13
        Me.cmdSelect.Text = "&Select"
        Me.cmdSelect.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Picture2)
        Me.Panel3.Controls.Add(Me.lblBack2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(490, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(315, 22)
        Me.Panel3.TabIndex = 17
        '
        'Picture2
        '
        Me.Picture2.BackColor = System.Drawing.SystemColors.Control
        Me.Picture2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture2.Image = CType(resources.GetObject("Picture2.Image"), System.Drawing.Image)
        Me.Picture2.Location = New System.Drawing.Point(8, 3)
        Me.Picture2.Name = "Picture2"
        Me.Picture2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture2.Size = New System.Drawing.Size(16, 16)
        Me.Picture2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Picture2.TabIndex = 48
        Me.Picture2.TabStop = False
        '
        'lblBack2
        '
        Me.lblBack2.AutoSize = True
        Me.lblBack2.BackColor = System.Drawing.SystemColors.Control
        Me.lblBack2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBack2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBack2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBack2.Location = New System.Drawing.Point(32, 3)
        Me.lblBack2.Name = "lblBack2"
        Me.lblBack2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBack2.Size = New System.Drawing.Size(171, 16)
        Me.lblBack2.TabIndex = 17
        Me.lblBack2.Text = "Fond de page du format :"
        '
        'lstSelect
        '
        Me.lstSelect.BackColor = System.Drawing.SystemColors.Window
        Me.lstSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstSelect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstSelect.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstSelect.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstSelect.IntegralHeight = False
        Me.lstSelect.ItemHeight = 16
        Me.lstSelect.Location = New System.Drawing.Point(490, 31)
        Me.lstSelect.Name = "lstSelect"
        Me.lstSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TableLayoutPanel1.SetRowSpan(Me.lstSelect, 5)
        Me.lstSelect.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstSelect.Size = New System.Drawing.Size(315, 292)
        Me.lstSelect.Sorted = True
        Me.lstSelect.TabIndex = 18
        '
        'cmdUnselectAll
        '
        Me.cmdUnselectAll.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdUnselectAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUnselectAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdUnselectAll.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUnselectAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUnselectAll.Location = New System.Drawing.Point(323, 240)
        Me.cmdUnselectAll.Name = "cmdUnselectAll"
        Me.cmdUnselectAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUnselectAll.Size = New System.Drawing.Size(161, 27)
        Me.cmdUnselectAll.TabIndex = 15
        Me.cmdUnselectAll.Text = "U&nselect all"
        Me.cmdUnselectAll.UseVisualStyleBackColor = True
        '
        'cmdUnselect
        '
        Me.cmdUnselect.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdUnselect.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUnselect.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdUnselect.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUnselect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUnselect.Location = New System.Drawing.Point(323, 206)
        Me.cmdUnselect.Name = "cmdUnselect"
        Me.cmdUnselect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUnselect.Size = New System.Drawing.Size(161, 27)
        Me.cmdUnselect.TabIndex = 16
        Me.cmdUnselect.Text = "&Unselect"
        Me.cmdUnselect.UseVisualStyleBackColor = True
        '
        '_SSTab1_TabPage2
        '
        Me._SSTab1_TabPage2.Controls.Add(Me.lstText)
        Me._SSTab1_TabPage2.Controls.Add(Me.cmdCopyText)
        Me._SSTab1_TabPage2.Controls.Add(Me.cmdNewText)
        Me._SSTab1_TabPage2.Controls.Add(Me.cmdDeleteText)
        Me._SSTab1_TabPage2.Controls.Add(Me.cmdInsertText)
        Me._SSTab1_TabPage2.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
        Me._SSTab1_TabPage2.Size = New System.Drawing.Size(815, 338)
        Me._SSTab1_TabPage2.TabIndex = 2
        Me._SSTab1_TabPage2.Text = "&Texts"
        '
        'lstText
        '
        Me.lstText.AllowColMove = False
        Me.lstText.AllowColSelect = False
        Me.lstText.AllowSort = False
        Me.lstText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstText.CaptionHeight = 17
        Me.lstText.ExtendRightColumn = True
        Me.lstText.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstText.GroupByCaption = "Drag a column header here to group by that column"
        Me.lstText.Images.Add(CType(resources.GetObject("lstText.Images"), System.Drawing.Image))
        Me.lstText.Location = New System.Drawing.Point(10, 10)
        Me.lstText.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.DottedCellBorder
        Me.lstText.Name = "lstText"
        Me.lstText.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.lstText.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.lstText.PreviewInfo.ZoomFactor = 75.0R
        Me.lstText.PrintInfo.PageSettings = CType(resources.GetObject("lstText.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.lstText.RowHeight = 15
        Me.lstText.ScrollTips = True
        Me.lstText.Size = New System.Drawing.Size(791, 282)
        Me.lstText.TabIndex = 24
        Me.lstText.Text = "C1TrueDBGrid1"
        Me.lstText.PropBag = resources.GetString("lstText.PropBag")
        '
        'cmdCopyText
        '
        Me.cmdCopyText.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCopyText.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCopyText.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCopyText.Enabled = False
        Me.cmdCopyText.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCopyText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCopyText.Location = New System.Drawing.Point(613, 302)
        Me.cmdCopyText.Name = "cmdCopyText"
        Me.cmdCopyText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCopyText.Size = New System.Drawing.Size(83, 27)
        Me.cmdCopyText.TabIndex = 22
        Me.cmdCopyText.Text = "&Duplik"
        Me.cmdCopyText.UseVisualStyleBackColor = True
        '
        'cmdNewText
        '
        Me.cmdNewText.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNewText.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNewText.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNewText.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNewText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNewText.Location = New System.Drawing.Point(449, 302)
        Me.cmdNewText.Name = "cmdNewText"
        Me.cmdNewText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNewText.Size = New System.Drawing.Size(72, 27)
        Me.cmdNewText.TabIndex = 20
        Me.cmdNewText.Text = "&New"
        Me.cmdNewText.UseVisualStyleBackColor = True
        '
        'cmdDeleteText
        '
        Me.cmdDeleteText.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteText.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDeleteText.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDeleteText.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeleteText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDeleteText.Location = New System.Drawing.Point(702, 302)
        Me.cmdDeleteText.Name = "cmdDeleteText"
        Me.cmdDeleteText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDeleteText.Size = New System.Drawing.Size(95, 27)
        Me.cmdDeleteText.TabIndex = 23
        Me.cmdDeleteText.Text = "&Delete"
        Me.cmdDeleteText.UseVisualStyleBackColor = True
        '
        'cmdInsertText
        '
        Me.cmdInsertText.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdInsertText.BackColor = System.Drawing.SystemColors.Control
        Me.cmdInsertText.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdInsertText.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInsertText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdInsertText.Location = New System.Drawing.Point(527, 302)
        Me.cmdInsertText.Name = "cmdInsertText"
        Me.cmdInsertText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdInsertText.Size = New System.Drawing.Size(80, 27)
        Me.cmdInsertText.TabIndex = 21
        Me.cmdInsertText.Text = "Insert"
        Me.cmdInsertText.UseVisualStyleBackColor = True
        '
        '_SSTab1_TabPage3
        '
        Me._SSTab1_TabPage3.Controls.Add(Me.lstBarCode)
        Me._SSTab1_TabPage3.Controls.Add(Me.cmdInsertBarCode)
        Me._SSTab1_TabPage3.Controls.Add(Me.cmdDeleteBarCode)
        Me._SSTab1_TabPage3.Controls.Add(Me.cmdNewBarCode)
        Me._SSTab1_TabPage3.Controls.Add(Me.cmdCopyBarCode)
        Me._SSTab1_TabPage3.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage3.Name = "_SSTab1_TabPage3"
        Me._SSTab1_TabPage3.Size = New System.Drawing.Size(815, 338)
        Me._SSTab1_TabPage3.TabIndex = 3
        Me._SSTab1_TabPage3.Text = "&Bar codes"
        '
        'lstBarCode
        '
        Me.lstBarCode.AllowColMove = False
        Me.lstBarCode.AllowColSelect = False
        Me.lstBarCode.AllowSort = False
        Me.lstBarCode.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstBarCode.CaptionHeight = 17
        Me.lstBarCode.ExtendRightColumn = True
        Me.lstBarCode.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstBarCode.GroupByCaption = "Drag a column header here to group by that column"
        Me.lstBarCode.Images.Add(CType(resources.GetObject("lstBarCode.Images"), System.Drawing.Image))
        Me.lstBarCode.Location = New System.Drawing.Point(8, 9)
        Me.lstBarCode.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.DottedCellBorder
        Me.lstBarCode.Name = "lstBarCode"
        Me.lstBarCode.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.lstBarCode.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.lstBarCode.PreviewInfo.ZoomFactor = 75.0R
        Me.lstBarCode.PrintInfo.PageSettings = CType(resources.GetObject("lstBarCode.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.lstBarCode.RecordSelectors = False
        Me.lstBarCode.RowHeight = 15
        Me.lstBarCode.Size = New System.Drawing.Size(804, 281)
        Me.lstBarCode.TabIndex = 29
        Me.lstBarCode.Text = "C1TrueDBGrid1"
        Me.lstBarCode.PropBag = resources.GetString("lstBarCode.PropBag")
        '
        'cmdInsertBarCode
        '
        Me.cmdInsertBarCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdInsertBarCode.BackColor = System.Drawing.SystemColors.Control
        Me.cmdInsertBarCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdInsertBarCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInsertBarCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdInsertBarCode.Location = New System.Drawing.Point(560, 296)
        Me.cmdInsertBarCode.Name = "cmdInsertBarCode"
        Me.cmdInsertBarCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdInsertBarCode.Size = New System.Drawing.Size(80, 27)
        Me.cmdInsertBarCode.TabIndex = 26
        Me.cmdInsertBarCode.Text = "&Insert"
        Me.cmdInsertBarCode.UseVisualStyleBackColor = True
        '
        'cmdDeleteBarCode
        '
        Me.cmdDeleteBarCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteBarCode.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDeleteBarCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDeleteBarCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeleteBarCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDeleteBarCode.Location = New System.Drawing.Point(732, 296)
        Me.cmdDeleteBarCode.Name = "cmdDeleteBarCode"
        Me.cmdDeleteBarCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDeleteBarCode.Size = New System.Drawing.Size(80, 27)
        Me.cmdDeleteBarCode.TabIndex = 28
        Me.cmdDeleteBarCode.Text = "&Delete"
        Me.cmdDeleteBarCode.UseVisualStyleBackColor = True
        '
        'cmdNewBarCode
        '
        Me.cmdNewBarCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNewBarCode.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNewBarCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNewBarCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNewBarCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNewBarCode.Location = New System.Drawing.Point(474, 296)
        Me.cmdNewBarCode.Name = "cmdNewBarCode"
        Me.cmdNewBarCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNewBarCode.Size = New System.Drawing.Size(80, 27)
        Me.cmdNewBarCode.TabIndex = 25
        Me.cmdNewBarCode.Text = "&New"
        Me.cmdNewBarCode.UseVisualStyleBackColor = True
        '
        'cmdCopyBarCode
        '
        Me.cmdCopyBarCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCopyBarCode.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCopyBarCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCopyBarCode.Enabled = False
        Me.cmdCopyBarCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCopyBarCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCopyBarCode.Location = New System.Drawing.Point(646, 296)
        Me.cmdCopyBarCode.Name = "cmdCopyBarCode"
        Me.cmdCopyBarCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCopyBarCode.Size = New System.Drawing.Size(80, 27)
        Me.cmdCopyBarCode.TabIndex = 27
        Me.cmdCopyBarCode.Text = "&Duplik"
        Me.cmdCopyBarCode.UseVisualStyleBackColor = True
        '
        '_SSTab1_TabPage4
        '
        Me._SSTab1_TabPage4.Controls.Add(Me.lstPicture)
        Me._SSTab1_TabPage4.Controls.Add(Me.cmdInsertPicture)
        Me._SSTab1_TabPage4.Controls.Add(Me.cmdDeletePicture)
        Me._SSTab1_TabPage4.Controls.Add(Me.cmdNewPicture)
        Me._SSTab1_TabPage4.Controls.Add(Me.cmdCopyPicture)
        Me._SSTab1_TabPage4.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage4.Name = "_SSTab1_TabPage4"
        Me._SSTab1_TabPage4.Size = New System.Drawing.Size(815, 338)
        Me._SSTab1_TabPage4.TabIndex = 4
        Me._SSTab1_TabPage4.Text = "&Picture"
        '
        'lstPicture
        '
        Me.lstPicture.AllowColMove = False
        Me.lstPicture.AllowColSelect = False
        Me.lstPicture.AllowRowSelect = False
        Me.lstPicture.AllowSort = False
        Me.lstPicture.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstPicture.CaptionHeight = 17
        Me.lstPicture.ExtendRightColumn = True
        Me.lstPicture.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstPicture.GroupByCaption = "Drag a column header here to group by that column"
        Me.lstPicture.Images.Add(CType(resources.GetObject("lstPicture.Images"), System.Drawing.Image))
        Me.lstPicture.Location = New System.Drawing.Point(7, 8)
        Me.lstPicture.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.DottedCellBorder
        Me.lstPicture.Name = "lstPicture"
        Me.lstPicture.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.lstPicture.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.lstPicture.PreviewInfo.ZoomFactor = 75.0R
        Me.lstPicture.PrintInfo.PageSettings = CType(resources.GetObject("lstPicture.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.lstPicture.RowHeight = 15
        Me.lstPicture.Size = New System.Drawing.Size(806, 283)
        Me.lstPicture.TabIndex = 34
        Me.lstPicture.Text = "C1TrueDBGrid1"
        Me.lstPicture.PropBag = resources.GetString("lstPicture.PropBag")
        '
        'cmdInsertPicture
        '
        Me.cmdInsertPicture.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdInsertPicture.BackColor = System.Drawing.SystemColors.Control
        Me.cmdInsertPicture.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdInsertPicture.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInsertPicture.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdInsertPicture.Location = New System.Drawing.Point(560, 298)
        Me.cmdInsertPicture.Name = "cmdInsertPicture"
        Me.cmdInsertPicture.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdInsertPicture.Size = New System.Drawing.Size(80, 27)
        Me.cmdInsertPicture.TabIndex = 31
        Me.cmdInsertPicture.TabStop = False
        Me.cmdInsertPicture.Text = "Insert"
        Me.cmdInsertPicture.UseVisualStyleBackColor = True
        '
        'cmdDeletePicture
        '
        Me.cmdDeletePicture.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeletePicture.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDeletePicture.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDeletePicture.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeletePicture.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDeletePicture.Location = New System.Drawing.Point(732, 298)
        Me.cmdDeletePicture.Name = "cmdDeletePicture"
        Me.cmdDeletePicture.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDeletePicture.Size = New System.Drawing.Size(80, 27)
        Me.cmdDeletePicture.TabIndex = 33
        Me.cmdDeletePicture.TabStop = False
        Me.cmdDeletePicture.Text = "&Delete"
        Me.cmdDeletePicture.UseVisualStyleBackColor = True
        '
        'cmdNewPicture
        '
        Me.cmdNewPicture.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNewPicture.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNewPicture.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNewPicture.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNewPicture.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNewPicture.Location = New System.Drawing.Point(474, 298)
        Me.cmdNewPicture.Name = "cmdNewPicture"
        Me.cmdNewPicture.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNewPicture.Size = New System.Drawing.Size(80, 27)
        Me.cmdNewPicture.TabIndex = 30
        Me.cmdNewPicture.TabStop = False
        Me.cmdNewPicture.Text = "&New"
        Me.cmdNewPicture.UseVisualStyleBackColor = True
        '
        'cmdCopyPicture
        '
        Me.cmdCopyPicture.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCopyPicture.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCopyPicture.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCopyPicture.Enabled = False
        Me.cmdCopyPicture.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCopyPicture.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCopyPicture.Location = New System.Drawing.Point(646, 298)
        Me.cmdCopyPicture.Name = "cmdCopyPicture"
        Me.cmdCopyPicture.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCopyPicture.Size = New System.Drawing.Size(80, 27)
        Me.cmdCopyPicture.TabIndex = 32
        Me.cmdCopyPicture.TabStop = False
        Me.cmdCopyPicture.Text = "&Duplik"
        Me.cmdCopyPicture.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(319, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.TabStop = False
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Enabled = False
        Me.cmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(62, 3)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(80, 27)
        Me.cmdOk.TabIndex = 2
        Me.cmdOk.TabStop = False
        Me.cmdOk.Text = "&OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'fraId
        '
        Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraId.BackColor = System.Drawing.SystemColors.Control
        Me.fraId.Controls.Add(Me.lblCompanyCodeValue)
        Me.fraId.Controls.Add(Me.lblCompanyCode)
        Me.fraId.Controls.Add(Me.Picture1)
        Me.fraId.Controls.Add(Me.lstCodes)
        Me.fraId.Controls.Add(Me.lblCodeValue)
        Me.fraId.Controls.Add(Me.lblCode)
        Me.fraId.Controls.Add(Me.lblCodes)
        Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraId.Location = New System.Drawing.Point(5, -1)
        Me.fraId.Name = "fraId"
        Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraId.Size = New System.Drawing.Size(823, 62)
        Me.fraId.TabIndex = 0
        Me.fraId.TabStop = False
        Me.fraId.Text = "Identify"
        Me.fraId.UseCompatibleTextRendering = True
        '
        'lblCompanyCodeValue
        '
        Me.lblCompanyCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompanyCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompanyCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCompanyCodeValue.Location = New System.Drawing.Point(439, 27)
        Me.lblCompanyCodeValue.Name = "lblCompanyCodeValue"
        Me.lblCompanyCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyCodeValue.Size = New System.Drawing.Size(77, 16)
        Me.lblCompanyCodeValue.TabIndex = 46
        Me.lblCompanyCodeValue.Text = "companyCode"
        '
        'lblCompanyCode
        '
        Me.lblCompanyCode.AutoSize = True
        Me.lblCompanyCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompanyCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompanyCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompanyCode.Location = New System.Drawing.Point(334, 27)
        Me.lblCompanyCode.Name = "lblCompanyCode"
        Me.lblCompanyCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyCode.Size = New System.Drawing.Size(99, 16)
        Me.lblCompanyCode.TabIndex = 45
        Me.lblCompanyCode.Text = "CompanyCode :"
        '
        'Picture1
        '
        Me.Picture1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Picture1.BackColor = System.Drawing.SystemColors.Control
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
        Me.Picture1.Location = New System.Drawing.Point(769, 17)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(32, 32)
        Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Picture1.TabIndex = 43
        Me.Picture1.TabStop = False
        '
        'lstCodes
        '
        Me.lstCodes.BackColor = System.Drawing.SystemColors.Window
        Me.lstCodes.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstCodes.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstCodes.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lstCodes.ItemHeight = 16
        Me.lstCodes.Location = New System.Drawing.Point(139, 17)
        Me.lstCodes.Name = "lstCodes"
        Me.lstCodes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstCodes.Size = New System.Drawing.Size(143, 36)
        Me.lstCodes.Sorted = True
        Me.lstCodes.TabIndex = 42
        Me.lstCodes.TabStop = False
        '
        'lblCodeValue
        '
        Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCodeValue.Location = New System.Drawing.Point(122, 27)
        Me.lblCodeValue.Name = "lblCodeValue"
        Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodeValue.Size = New System.Drawing.Size(77, 16)
        Me.lblCodeValue.TabIndex = 44
        Me.lblCodeValue.Text = "code"
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCode.Location = New System.Drawing.Point(32, 27)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCode.Size = New System.Drawing.Size(81, 16)
        Me.lblCode.TabIndex = 41
        Me.lblCode.Text = "Codes : (EN)"
        '
        'lblCodes
        '
        Me.lblCodes.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodes.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodes.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCodes.Location = New System.Drawing.Point(8, 27)
        Me.lblCodes.Name = "lblCodes"
        Me.lblCodes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodes.Size = New System.Drawing.Size(153, 16)
        Me.lblCodes.TabIndex = 40
        Me.lblCodes.Text = "Titles codes :"
        '
        'panelValidationButtons
        '
        Me.panelValidationButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelValidationButtons.Controls.Add(Me.cmdHelp)
        Me.panelValidationButtons.Controls.Add(Me.cmdCancel)
        Me.panelValidationButtons.Controls.Add(Me.chkPreview)
        Me.panelValidationButtons.Controls.Add(Me.cmdTest)
        Me.panelValidationButtons.Controls.Add(Me.cmdOk)
        Me.panelValidationButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.panelValidationButtons.Location = New System.Drawing.Point(339, 442)
        Me.panelValidationButtons.Name = "panelValidationButtons"
        Me.panelValidationButtons.Size = New System.Drawing.Size(488, 33)
        Me.panelValidationButtons.TabIndex = 8
        '
        'chkPreview
        '
        Me.chkPreview.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkPreview.Location = New System.Drawing.Point(234, 3)
        Me.chkPreview.Name = "chkPreview"
        Me.chkPreview.Size = New System.Drawing.Size(79, 26)
        Me.chkPreview.TabIndex = 10
        Me.chkPreview.Text = "chkPreview"
        Me.chkPreview.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkPreview.UseVisualStyleBackColor = True
        '
        'cmdTest
        '
        Me.cmdTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdTest.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTest.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTest.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTest.Location = New System.Drawing.Point(148, 3)
        Me.cmdTest.Name = "cmdTest"
        Me.cmdTest.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTest.Size = New System.Drawing.Size(80, 27)
        Me.cmdTest.TabIndex = 3
        Me.cmdTest.TabStop = False
        Me.cmdTest.Text = "&Test"
        Me.cmdTest.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(5, 67)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SSTab1)
        Me.SplitContainer1.Panel1MinSize = 600
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.pictPreview)
        Me.SplitContainer1.Panel2Collapsed = True
        Me.SplitContainer1.Size = New System.Drawing.Size(823, 364)
        Me.SplitContainer1.SplitterDistance = 600
        Me.SplitContainer1.TabIndex = 9
        '
        'pictPreview
        '
        Me.pictPreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pictPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pictPreview.Location = New System.Drawing.Point(0, 0)
        Me.pictPreview.Name = "pictPreview"
        Me.pictPreview.Size = New System.Drawing.Size(25, 100)
        Me.pictPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pictPreview.TabIndex = 0
        Me.pictPreview.TabStop = False
        '
        'mdiPrintingFormat
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(833, 484)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.panelValidationButtons)
        Me.Controls.Add(Me.fraId)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 27)
        Me.MinimumSize = New System.Drawing.Size(841, 511)
        Me.Name = "mdiPrintingFormat"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Printing format"
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me._SSTab1_TabPage0.PerformLayout()
        CType(Me.mskHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GEcboOPOSUsage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboSupport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboPrinter, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage2.ResumeLayout(False)
        CType(Me.lstText, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage3.ResumeLayout(False)
        CType(Me.lstBarCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage4.ResumeLayout(False)
        CType(Me.lstPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraId.ResumeLayout(False)
        Me.fraId.PerformLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelValidationButtons.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.pictPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class

#Region "Imports"

Imports System.Windows.Forms
Imports System.Drawing
Imports System.Collections.Generic


Imports GUIData.GGlobals

Imports GUI
Imports GUI.GUITools
Imports GData
Imports GTools
Imports GBasic
Imports GReport
Imports GDta
Imports GStock
Imports GBasic.GBasic
Imports GBasic.GTools

#End Region


Partial Friend Class mdiMoreInfo

    Inherits System.Windows.Forms.Form

#Region "Component Form Definition"
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiMoreInfo))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutCaptureAttribute = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutText = New System.Windows.Forms.TableLayoutPanel()
        Me.panelListHeader = New System.Windows.Forms.Panel()
        Me.chkListOutside = New System.Windows.Forms.CheckBox()
        Me.lblList = New System.Windows.Forms.Label()
        Me.gComboList = New GXComboBox.GComboBox()
        Me.panelTextDefault = New System.Windows.Forms.Panel()
        Me.gMskDefaultText = New GXMask.GMask()
        Me.lblDefaultText = New System.Windows.Forms.Label()
        Me.panelStringFormat = New System.Windows.Forms.Panel()
        Me.cmdConstraint = New System.Windows.Forms.Button()
        Me.comboFormatType = New System.Windows.Forms.ComboBox()
        Me.lblConstraint = New System.Windows.Forms.Label()
        Me.gMskConstraint = New GXMask.GMask()
        Me.lblFormatType = New System.Windows.Forms.Label()
        Me.panelStringHeader = New System.Windows.Forms.Panel()
        Me.chkStringMultiLine = New System.Windows.Forms.CheckBox()
        Me.TableLayoutTextLength = New System.Windows.Forms.TableLayoutPanel()
        Me.panelMaxLength = New System.Windows.Forms.Panel()
        Me.gNumMaxLength = New GXNumeric.GNumeric()
        Me.lblMaxLength = New System.Windows.Forms.Label()
        Me.panelMinLength = New System.Windows.Forms.Panel()
        Me.gNumMinLength = New GXNumeric.GNumeric()
        Me.lblMinLength = New System.Windows.Forms.Label()
        Me.panelBoolean = New System.Windows.Forms.Panel()
        Me.lblDefaultBoolean = New System.Windows.Forms.Label()
        Me.chkDefaultBoolean = New System.Windows.Forms.CheckBox()
        Me.panelNumeric = New System.Windows.Forms.Panel()
        Me.gNumDefaultValue = New GXNumeric.GNumeric()
        Me.gNumMaxValue = New GXNumeric.GNumeric()
        Me.gNumMinValue = New GXNumeric.GNumeric()
        Me.lblMinNum = New System.Windows.Forms.Label()
        Me.lblMaxNum = New System.Windows.Forms.Label()
        Me.lblDefaultNum = New System.Windows.Forms.Label()
        Me.panelPerformance = New System.Windows.Forms.Panel()
        Me.gComboCalendar = New GXComboBox.GComboBox()
        Me.lblCalendar = New System.Windows.Forms.Label()
        Me.panelDateTime = New System.Windows.Forms.Panel()
        Me.gMskDefaultTime = New GXMask.GMask()
        Me.gMskMinTime = New GXMask.GMask()
        Me.gMskMaxTime = New GXMask.GMask()
        Me.gMskMaxDate = New GXMask.GMask()
        Me.lblMinDateTime = New System.Windows.Forms.Label()
        Me.gMskMinDate = New GXMask.GMask()
        Me.gMskDefaultDate = New GXMask.GMask()
        Me.lblMaxDateTime = New System.Windows.Forms.Label()
        Me.lblDefaultDateTime = New System.Windows.Forms.Label()
        Me.pnlType = New System.Windows.Forms.Panel()
        Me.chkPersonalData = New System.Windows.Forms.CheckBox()
        Me.GEComboType = New GXECombo.GECombo()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.chkVisible = New System.Windows.Forms.CheckBox()
        Me.lblType = New System.Windows.Forms.Label()
        Me.cmdNamesManager = New System.Windows.Forms.Button()
        Me.mskLabel = New GXMask.GMask()
        Me.lblLabel = New System.Windows.Forms.Label()
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
        Me.GEComboProcess = New GXECombo.GECombo()
        Me.lblProcessType = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.fraId = New System.Windows.Forms.GroupBox()
        Me.lblCompanyCodeValue = New System.Windows.Forms.Label()
        Me.lblCompanyCode = New System.Windows.Forms.Label()
        Me.picInfo = New System.Windows.Forms.PictureBox()
        Me.mskCode = New GXMask.GMask()
        Me.lblCodeValue = New System.Windows.Forms.Label()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutCaptureAttribute.SuspendLayout()
        Me.TableLayoutText.SuspendLayout()
        Me.panelListHeader.SuspendLayout()
        CType(Me.gComboList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelTextDefault.SuspendLayout()
        CType(Me.gMskDefaultText, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelStringFormat.SuspendLayout()
        CType(Me.gMskConstraint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelStringHeader.SuspendLayout()
        Me.TableLayoutTextLength.SuspendLayout()
        Me.panelMaxLength.SuspendLayout()
        CType(Me.gNumMaxLength, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelMinLength.SuspendLayout()
        CType(Me.gNumMinLength, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelBoolean.SuspendLayout()
        Me.panelNumeric.SuspendLayout()
        CType(Me.gNumDefaultValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gNumMaxValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gNumMinValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelPerformance.SuspendLayout()
        CType(Me.gComboCalendar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelDateTime.SuspendLayout()
        CType(Me.gMskDefaultTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gMskMinTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gMskMaxTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gMskMaxDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gMskMinDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gMskDefaultDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlType.SuspendLayout()
        CType(Me.GEComboType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage1.SuspendLayout()
        CType(Me.GEComboProcess, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraId.SuspendLayout()
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(704, 879)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 4
        Me.cmdHelp.Text = "A&ide"
        Me.cmdHelp.UseVisualStyleBackColor = True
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
        Me.SSTab1.Location = New System.Drawing.Point(7, 69)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(777, 804)
        Me.SSTab1.TabIndex = 1
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.TableLayoutPanel1)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(769, 778)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "&Caractéristiques"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.pnlType, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutCaptureAttribute, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(769, 778)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'TableLayoutCaptureAttribute
        '
        Me.TableLayoutCaptureAttribute.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutCaptureAttribute.ColumnCount = 1
        Me.TableLayoutCaptureAttribute.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutCaptureAttribute.Controls.Add(Me.TableLayoutText, 0, 4)
        Me.TableLayoutCaptureAttribute.Controls.Add(Me.panelBoolean, 0, 3)
        Me.TableLayoutCaptureAttribute.Controls.Add(Me.panelNumeric, 0, 0)
        Me.TableLayoutCaptureAttribute.Controls.Add(Me.panelPerformance, 0, 1)
        Me.TableLayoutCaptureAttribute.Controls.Add(Me.panelDateTime, 0, 2)
        Me.TableLayoutCaptureAttribute.Location = New System.Drawing.Point(3, 96)
        Me.TableLayoutCaptureAttribute.Name = "TableLayoutCaptureAttribute"
        Me.TableLayoutCaptureAttribute.RowCount = 5
        Me.TableLayoutCaptureAttribute.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutCaptureAttribute.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutCaptureAttribute.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutCaptureAttribute.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutCaptureAttribute.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutCaptureAttribute.Size = New System.Drawing.Size(763, 679)
        Me.TableLayoutCaptureAttribute.TabIndex = 1
        '
        'TableLayoutText
        '
        Me.TableLayoutText.ColumnCount = 1
        Me.TableLayoutText.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutText.Controls.Add(Me.panelListHeader, 0, 0)
        Me.TableLayoutText.Controls.Add(Me.panelTextDefault, 0, 4)
        Me.TableLayoutText.Controls.Add(Me.panelStringFormat, 0, 3)
        Me.TableLayoutText.Controls.Add(Me.panelStringHeader, 0, 1)
        Me.TableLayoutText.Controls.Add(Me.TableLayoutTextLength, 0, 2)
        Me.TableLayoutText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutText.Location = New System.Drawing.Point(3, 260)
        Me.TableLayoutText.Name = "TableLayoutText"
        Me.TableLayoutText.RowCount = 5
        Me.TableLayoutText.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutText.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutText.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutText.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutText.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutText.Size = New System.Drawing.Size(757, 416)
        Me.TableLayoutText.TabIndex = 4
        '
        'panelListHeader
        '
        Me.panelListHeader.Controls.Add(Me.chkListOutside)
        Me.panelListHeader.Controls.Add(Me.lblList)
        Me.panelListHeader.Controls.Add(Me.gComboList)
        Me.panelListHeader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelListHeader.Location = New System.Drawing.Point(3, 3)
        Me.panelListHeader.Name = "panelListHeader"
        Me.panelListHeader.Size = New System.Drawing.Size(751, 57)
        Me.panelListHeader.TabIndex = 0
        '
        'chkListOutside
        '
        Me.chkListOutside.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkListOutside.BackColor = System.Drawing.SystemColors.Control
        Me.chkListOutside.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkListOutside.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkListOutside.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkListOutside.Location = New System.Drawing.Point(125, 35)
        Me.chkListOutside.Name = "chkListOutside"
        Me.chkListOutside.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkListOutside.Size = New System.Drawing.Size(623, 18)
        Me.chkListOutside.TabIndex = 2
        Me.chkListOutside.Text = "Capture Outside List"
        Me.chkListOutside.UseVisualStyleBackColor = False
        '
        'lblList
        '
        Me.lblList.AutoSize = True
        Me.lblList.BackColor = System.Drawing.SystemColors.Control
        Me.lblList.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblList.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblList.Location = New System.Drawing.Point(0, 8)
        Me.lblList.Name = "lblList"
        Me.lblList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblList.Size = New System.Drawing.Size(32, 16)
        Me.lblList.TabIndex = 0
        Me.lblList.Text = "List:"
        '
        'gComboList
        '
        Me.gComboList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gComboList.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.gComboList.FontSize = CType(10, Short)
        Me.gComboList.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gComboList.GEnabled = True
        Me.gComboList.Location = New System.Drawing.Point(125, 3)
        Me.gComboList.Mask = Nothing
        Me.gComboList.MaxLength = CType(5, Short)
        Me.gComboList.Name = "gComboList"
        Me.gComboList.SelectedIndex = -1
        Me.gComboList.SelectedItem = Nothing
        Me.gComboList.Size = New System.Drawing.Size(595, 26)
        Me.gComboList.TabIndex = 1
        Me.gComboList.Tabul = True
        Me.gComboList.TextProportion = 0.17R
        Me.gComboList.UpperLower = False
        Me.gComboList.VisibleText = True
        '
        'panelTextDefault
        '
        Me.panelTextDefault.Controls.Add(Me.gMskDefaultText)
        Me.panelTextDefault.Controls.Add(Me.lblDefaultText)
        Me.panelTextDefault.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelTextDefault.Location = New System.Drawing.Point(3, 203)
        Me.panelTextDefault.Name = "panelTextDefault"
        Me.panelTextDefault.Size = New System.Drawing.Size(751, 210)
        Me.panelTextDefault.TabIndex = 4
        '
        'gMskDefaultText
        '
        Me.gMskDefaultText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gMskDefaultText.BackColor = System.Drawing.SystemColors.Window
        Me.gMskDefaultText.BorderStyle = CType(1, Short)
        Me.gMskDefaultText.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gMskDefaultText.FontBold = False
        Me.gMskDefaultText.FontSize = CType(10, Short)
        Me.gMskDefaultText.GEnabled = True
        Me.gMskDefaultText.Location = New System.Drawing.Point(125, 3)
        Me.gMskDefaultText.Mask = Nothing
        Me.gMskDefaultText.MaxLength = CType(32, Short)
        Me.gMskDefaultText.Name = "gMskDefaultText"
        Me.gMskDefaultText.PasswordChar = ""
        Me.gMskDefaultText.PromptInclude = False
        Me.gMskDefaultText.Size = New System.Drawing.Size(595, 23)
        Me.gMskDefaultText.TabIndex = 1
        Me.gMskDefaultText.UpperLower = True
        '
        'lblDefaultText
        '
        Me.lblDefaultText.AutoSize = True
        Me.lblDefaultText.BackColor = System.Drawing.SystemColors.Control
        Me.lblDefaultText.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDefaultText.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDefaultText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDefaultText.Location = New System.Drawing.Point(0, 6)
        Me.lblDefaultText.Name = "lblDefaultText"
        Me.lblDefaultText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDefaultText.Size = New System.Drawing.Size(82, 16)
        Me.lblDefaultText.TabIndex = 0
        Me.lblDefaultText.Text = "Default Text:"
        '
        'panelStringFormat
        '
        Me.panelStringFormat.Controls.Add(Me.cmdConstraint)
        Me.panelStringFormat.Controls.Add(Me.comboFormatType)
        Me.panelStringFormat.Controls.Add(Me.lblConstraint)
        Me.panelStringFormat.Controls.Add(Me.gMskConstraint)
        Me.panelStringFormat.Controls.Add(Me.lblFormatType)
        Me.panelStringFormat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelStringFormat.Location = New System.Drawing.Point(3, 140)
        Me.panelStringFormat.Name = "panelStringFormat"
        Me.panelStringFormat.Size = New System.Drawing.Size(751, 57)
        Me.panelStringFormat.TabIndex = 3
        '
        'cmdConstraint
        '
        Me.cmdConstraint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdConstraint.BackColor = System.Drawing.SystemColors.Control
        Me.cmdConstraint.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdConstraint.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConstraint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdConstraint.Location = New System.Drawing.Point(687, 33)
        Me.cmdConstraint.Name = "cmdConstraint"
        Me.cmdConstraint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdConstraint.Size = New System.Drawing.Size(33, 22)
        Me.cmdConstraint.TabIndex = 4
        Me.cmdConstraint.Text = "..."
        Me.cmdConstraint.UseVisualStyleBackColor = True
        '
        'comboFormatType
        '
        Me.comboFormatType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.comboFormatType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboFormatType.Location = New System.Drawing.Point(125, 3)
        Me.comboFormatType.Name = "comboFormatType"
        Me.comboFormatType.Size = New System.Drawing.Size(595, 24)
        Me.comboFormatType.Sorted = True
        Me.comboFormatType.TabIndex = 1
        '
        'lblConstraint
        '
        Me.lblConstraint.AutoSize = True
        Me.lblConstraint.BackColor = System.Drawing.SystemColors.Control
        Me.lblConstraint.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblConstraint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConstraint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblConstraint.Location = New System.Drawing.Point(0, 36)
        Me.lblConstraint.Name = "lblConstraint"
        Me.lblConstraint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblConstraint.Size = New System.Drawing.Size(71, 16)
        Me.lblConstraint.TabIndex = 2
        Me.lblConstraint.Text = "Constraint:"
        '
        'gMskConstraint
        '
        Me.gMskConstraint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gMskConstraint.BackColor = System.Drawing.SystemColors.Window
        Me.gMskConstraint.BorderStyle = CType(1, Short)
        Me.gMskConstraint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gMskConstraint.FontBold = False
        Me.gMskConstraint.FontSize = CType(10, Short)
        Me.gMskConstraint.GEnabled = True
        Me.gMskConstraint.Location = New System.Drawing.Point(125, 33)
        Me.gMskConstraint.Mask = Nothing
        Me.gMskConstraint.MaxLength = CType(128, Short)
        Me.gMskConstraint.Name = "gMskConstraint"
        Me.gMskConstraint.PasswordChar = ""
        Me.gMskConstraint.PromptInclude = False
        Me.gMskConstraint.Size = New System.Drawing.Size(552, 23)
        Me.gMskConstraint.TabIndex = 3
        Me.gMskConstraint.UpperLower = True
        '
        'lblFormatType
        '
        Me.lblFormatType.AutoSize = True
        Me.lblFormatType.BackColor = System.Drawing.SystemColors.Control
        Me.lblFormatType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFormatType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFormatType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFormatType.Location = New System.Drawing.Point(0, 7)
        Me.lblFormatType.Name = "lblFormatType"
        Me.lblFormatType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFormatType.Size = New System.Drawing.Size(86, 16)
        Me.lblFormatType.TabIndex = 0
        Me.lblFormatType.Text = "Format Type:"
        '
        'panelStringHeader
        '
        Me.panelStringHeader.Controls.Add(Me.chkStringMultiLine)
        Me.panelStringHeader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelStringHeader.Location = New System.Drawing.Point(3, 66)
        Me.panelStringHeader.Name = "panelStringHeader"
        Me.panelStringHeader.Size = New System.Drawing.Size(751, 24)
        Me.panelStringHeader.TabIndex = 1
        '
        'chkStringMultiLine
        '
        Me.chkStringMultiLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkStringMultiLine.BackColor = System.Drawing.SystemColors.Control
        Me.chkStringMultiLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkStringMultiLine.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkStringMultiLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkStringMultiLine.Location = New System.Drawing.Point(125, 3)
        Me.chkStringMultiLine.Name = "chkStringMultiLine"
        Me.chkStringMultiLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkStringMultiLine.Size = New System.Drawing.Size(623, 20)
        Me.chkStringMultiLine.TabIndex = 0
        Me.chkStringMultiLine.Text = "Multi-lines"
        Me.chkStringMultiLine.UseVisualStyleBackColor = False
        '
        'TableLayoutTextLength
        '
        Me.TableLayoutTextLength.ColumnCount = 2
        Me.TableLayoutTextLength.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutTextLength.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutTextLength.Controls.Add(Me.panelMaxLength, 1, 0)
        Me.TableLayoutTextLength.Controls.Add(Me.panelMinLength, 0, 0)
        Me.TableLayoutTextLength.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutTextLength.Location = New System.Drawing.Point(3, 96)
        Me.TableLayoutTextLength.Name = "TableLayoutTextLength"
        Me.TableLayoutTextLength.RowCount = 1
        Me.TableLayoutTextLength.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutTextLength.Size = New System.Drawing.Size(751, 38)
        Me.TableLayoutTextLength.TabIndex = 2
        '
        'panelMaxLength
        '
        Me.panelMaxLength.Controls.Add(Me.gNumMaxLength)
        Me.panelMaxLength.Controls.Add(Me.lblMaxLength)
        Me.panelMaxLength.Location = New System.Drawing.Point(378, 3)
        Me.panelMaxLength.Name = "panelMaxLength"
        Me.panelMaxLength.Size = New System.Drawing.Size(222, 31)
        Me.panelMaxLength.TabIndex = 1
        '
        'gNumMaxLength
        '
        Me.gNumMaxLength.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gNumMaxLength.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.gNumMaxLength.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gNumMaxLength.FontSize = CType(10, Short)
        Me.gNumMaxLength.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gNumMaxLength.GAllowEmpty = False
        Me.gNumMaxLength.GEnabled = True
        Me.gNumMaxLength.Location = New System.Drawing.Point(129, 3)
        Me.gNumMaxLength.Name = "gNumMaxLength"
        Me.gNumMaxLength.Negative = False
        Me.gNumMaxLength.Size = New System.Drawing.Size(90, 23)
        Me.gNumMaxLength.TabIndex = 1
        Me.gNumMaxLength.ViewFormat = ""
        '
        'lblMaxLength
        '
        Me.lblMaxLength.AutoSize = True
        Me.lblMaxLength.BackColor = System.Drawing.SystemColors.Control
        Me.lblMaxLength.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMaxLength.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxLength.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMaxLength.Location = New System.Drawing.Point(3, 6)
        Me.lblMaxLength.Name = "lblMaxLength"
        Me.lblMaxLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMaxLength.Size = New System.Drawing.Size(78, 16)
        Me.lblMaxLength.TabIndex = 0
        Me.lblMaxLength.Text = "Max Length:"
        '
        'panelMinLength
        '
        Me.panelMinLength.Controls.Add(Me.gNumMinLength)
        Me.panelMinLength.Controls.Add(Me.lblMinLength)
        Me.panelMinLength.Location = New System.Drawing.Point(3, 3)
        Me.panelMinLength.Name = "panelMinLength"
        Me.panelMinLength.Size = New System.Drawing.Size(222, 31)
        Me.panelMinLength.TabIndex = 0
        '
        'gNumMinLength
        '
        Me.gNumMinLength.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gNumMinLength.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.gNumMinLength.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gNumMinLength.FontSize = CType(10, Short)
        Me.gNumMinLength.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gNumMinLength.GAllowEmpty = False
        Me.gNumMinLength.GEnabled = True
        Me.gNumMinLength.Location = New System.Drawing.Point(122, 3)
        Me.gNumMinLength.Name = "gNumMinLength"
        Me.gNumMinLength.Negative = False
        Me.gNumMinLength.Size = New System.Drawing.Size(97, 23)
        Me.gNumMinLength.TabIndex = 1
        Me.gNumMinLength.ViewFormat = ""
        '
        'lblMinLength
        '
        Me.lblMinLength.AutoSize = True
        Me.lblMinLength.BackColor = System.Drawing.SystemColors.Control
        Me.lblMinLength.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMinLength.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMinLength.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMinLength.Location = New System.Drawing.Point(-3, 6)
        Me.lblMinLength.Name = "lblMinLength"
        Me.lblMinLength.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMinLength.Size = New System.Drawing.Size(75, 16)
        Me.lblMinLength.TabIndex = 0
        Me.lblMinLength.Text = "Min Length:"
        '
        'panelBoolean
        '
        Me.panelBoolean.Controls.Add(Me.lblDefaultBoolean)
        Me.panelBoolean.Controls.Add(Me.chkDefaultBoolean)
        Me.panelBoolean.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelBoolean.Location = New System.Drawing.Point(3, 226)
        Me.panelBoolean.Name = "panelBoolean"
        Me.panelBoolean.Size = New System.Drawing.Size(757, 28)
        Me.panelBoolean.TabIndex = 3
        '
        'lblDefaultBoolean
        '
        Me.lblDefaultBoolean.AutoSize = True
        Me.lblDefaultBoolean.BackColor = System.Drawing.SystemColors.Control
        Me.lblDefaultBoolean.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDefaultBoolean.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDefaultBoolean.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDefaultBoolean.Location = New System.Drawing.Point(3, 6)
        Me.lblDefaultBoolean.Name = "lblDefaultBoolean"
        Me.lblDefaultBoolean.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDefaultBoolean.Size = New System.Drawing.Size(102, 16)
        Me.lblDefaultBoolean.TabIndex = 0
        Me.lblDefaultBoolean.Text = "Default Boolean:"
        '
        'chkDefaultBoolean
        '
        Me.chkDefaultBoolean.AutoSize = True
        Me.chkDefaultBoolean.Location = New System.Drawing.Point(128, 5)
        Me.chkDefaultBoolean.Name = "chkDefaultBoolean"
        Me.chkDefaultBoolean.Size = New System.Drawing.Size(75, 20)
        Me.chkDefaultBoolean.TabIndex = 1
        Me.chkDefaultBoolean.Text = "Checked"
        Me.chkDefaultBoolean.UseVisualStyleBackColor = True
        '
        'panelNumeric
        '
        Me.panelNumeric.Controls.Add(Me.gNumDefaultValue)
        Me.panelNumeric.Controls.Add(Me.gNumMaxValue)
        Me.panelNumeric.Controls.Add(Me.gNumMinValue)
        Me.panelNumeric.Controls.Add(Me.lblMinNum)
        Me.panelNumeric.Controls.Add(Me.lblMaxNum)
        Me.panelNumeric.Controls.Add(Me.lblDefaultNum)
        Me.panelNumeric.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelNumeric.Location = New System.Drawing.Point(3, 3)
        Me.panelNumeric.Name = "panelNumeric"
        Me.panelNumeric.Size = New System.Drawing.Size(757, 85)
        Me.panelNumeric.TabIndex = 0
        '
        'gNumDefaultValue
        '
        Me.gNumDefaultValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gNumDefaultValue.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.gNumDefaultValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gNumDefaultValue.FontSize = CType(10, Short)
        Me.gNumDefaultValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gNumDefaultValue.GAllowEmpty = True
        Me.gNumDefaultValue.GEnabled = True
        Me.gNumDefaultValue.Location = New System.Drawing.Point(128, 61)
        Me.gNumDefaultValue.Name = "gNumDefaultValue"
        Me.gNumDefaultValue.Negative = False
        Me.gNumDefaultValue.Size = New System.Drawing.Size(595, 23)
        Me.gNumDefaultValue.TabIndex = 5
        Me.gNumDefaultValue.ViewFormat = ""
        '
        'gNumMaxValue
        '
        Me.gNumMaxValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gNumMaxValue.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.gNumMaxValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gNumMaxValue.FontSize = CType(10, Short)
        Me.gNumMaxValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gNumMaxValue.GAllowEmpty = True
        Me.gNumMaxValue.GEnabled = True
        Me.gNumMaxValue.Location = New System.Drawing.Point(128, 32)
        Me.gNumMaxValue.Name = "gNumMaxValue"
        Me.gNumMaxValue.Negative = False
        Me.gNumMaxValue.Size = New System.Drawing.Size(595, 23)
        Me.gNumMaxValue.TabIndex = 3
        Me.gNumMaxValue.ViewFormat = ""
        '
        'gNumMinValue
        '
        Me.gNumMinValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gNumMinValue.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.gNumMinValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gNumMinValue.FontSize = CType(10, Short)
        Me.gNumMinValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gNumMinValue.GAllowEmpty = True
        Me.gNumMinValue.GEnabled = True
        Me.gNumMinValue.Location = New System.Drawing.Point(128, 3)
        Me.gNumMinValue.Name = "gNumMinValue"
        Me.gNumMinValue.Negative = False
        Me.gNumMinValue.Size = New System.Drawing.Size(595, 23)
        Me.gNumMinValue.TabIndex = 1
        Me.gNumMinValue.ViewFormat = ""
        '
        'lblMinNum
        '
        Me.lblMinNum.AutoSize = True
        Me.lblMinNum.BackColor = System.Drawing.SystemColors.Control
        Me.lblMinNum.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMinNum.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMinNum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMinNum.Location = New System.Drawing.Point(3, 6)
        Me.lblMinNum.Name = "lblMinNum"
        Me.lblMinNum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMinNum.Size = New System.Drawing.Size(63, 16)
        Me.lblMinNum.TabIndex = 0
        Me.lblMinNum.Text = "Min Num:"
        '
        'lblMaxNum
        '
        Me.lblMaxNum.AutoSize = True
        Me.lblMaxNum.BackColor = System.Drawing.SystemColors.Control
        Me.lblMaxNum.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMaxNum.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxNum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMaxNum.Location = New System.Drawing.Point(3, 35)
        Me.lblMaxNum.Name = "lblMaxNum"
        Me.lblMaxNum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMaxNum.Size = New System.Drawing.Size(66, 16)
        Me.lblMaxNum.TabIndex = 2
        Me.lblMaxNum.Text = "Max Num:"
        '
        'lblDefaultNum
        '
        Me.lblDefaultNum.AutoSize = True
        Me.lblDefaultNum.BackColor = System.Drawing.SystemColors.Control
        Me.lblDefaultNum.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDefaultNum.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDefaultNum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDefaultNum.Location = New System.Drawing.Point(3, 64)
        Me.lblDefaultNum.Name = "lblDefaultNum"
        Me.lblDefaultNum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDefaultNum.Size = New System.Drawing.Size(83, 16)
        Me.lblDefaultNum.TabIndex = 4
        Me.lblDefaultNum.Text = "Default Num:"
        '
        'panelPerformance
        '
        Me.panelPerformance.AutoSize = True
        Me.panelPerformance.Controls.Add(Me.gComboCalendar)
        Me.panelPerformance.Controls.Add(Me.lblCalendar)
        Me.panelPerformance.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelPerformance.Location = New System.Drawing.Point(3, 94)
        Me.panelPerformance.Name = "panelPerformance"
        Me.panelPerformance.Size = New System.Drawing.Size(757, 31)
        Me.panelPerformance.TabIndex = 1
        '
        'gComboCalendar
        '
        Me.gComboCalendar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gComboCalendar.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.gComboCalendar.FontSize = CType(10, Short)
        Me.gComboCalendar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.gComboCalendar.GEnabled = True
        Me.gComboCalendar.Location = New System.Drawing.Point(128, 3)
        Me.gComboCalendar.Mask = Nothing
        Me.gComboCalendar.MaxLength = CType(0, Short)
        Me.gComboCalendar.Name = "gComboCalendar"
        Me.gComboCalendar.SelectedIndex = -1
        Me.gComboCalendar.SelectedItem = Nothing
        Me.gComboCalendar.Size = New System.Drawing.Size(595, 25)
        Me.gComboCalendar.TabIndex = 1
        Me.gComboCalendar.Tabul = True
        Me.gComboCalendar.TextProportion = 0.17R
        Me.gComboCalendar.UpperLower = True
        Me.gComboCalendar.VisibleText = True
        '
        'lblCalendar
        '
        Me.lblCalendar.AutoSize = True
        Me.lblCalendar.BackColor = System.Drawing.SystemColors.Control
        Me.lblCalendar.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCalendar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalendar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCalendar.Location = New System.Drawing.Point(3, 7)
        Me.lblCalendar.Name = "lblCalendar"
        Me.lblCalendar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCalendar.Size = New System.Drawing.Size(64, 16)
        Me.lblCalendar.TabIndex = 0
        Me.lblCalendar.Text = "Calendar:"
        '
        'panelDateTime
        '
        Me.panelDateTime.Controls.Add(Me.gMskDefaultTime)
        Me.panelDateTime.Controls.Add(Me.gMskMinTime)
        Me.panelDateTime.Controls.Add(Me.gMskMaxTime)
        Me.panelDateTime.Controls.Add(Me.gMskMaxDate)
        Me.panelDateTime.Controls.Add(Me.lblMinDateTime)
        Me.panelDateTime.Controls.Add(Me.gMskMinDate)
        Me.panelDateTime.Controls.Add(Me.gMskDefaultDate)
        Me.panelDateTime.Controls.Add(Me.lblMaxDateTime)
        Me.panelDateTime.Controls.Add(Me.lblDefaultDateTime)
        Me.panelDateTime.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelDateTime.Location = New System.Drawing.Point(3, 131)
        Me.panelDateTime.Name = "panelDateTime"
        Me.panelDateTime.Size = New System.Drawing.Size(757, 89)
        Me.panelDateTime.TabIndex = 2
        '
        'gMskDefaultTime
        '
        Me.gMskDefaultTime.BackColor = System.Drawing.SystemColors.Window
        Me.gMskDefaultTime.BorderStyle = CType(1, Short)
        Me.gMskDefaultTime.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gMskDefaultTime.FontBold = False
        Me.gMskDefaultTime.FontSize = CType(10, Short)
        Me.gMskDefaultTime.GEnabled = True
        Me.gMskDefaultTime.Location = New System.Drawing.Point(243, 61)
        Me.gMskDefaultTime.Mask = "##:##:##"
        Me.gMskDefaultTime.MaxLength = CType(0, Short)
        Me.gMskDefaultTime.Name = "gMskDefaultTime"
        Me.gMskDefaultTime.PasswordChar = ""
        Me.gMskDefaultTime.PromptInclude = True
        Me.gMskDefaultTime.Size = New System.Drawing.Size(97, 23)
        Me.gMskDefaultTime.TabIndex = 8
        Me.gMskDefaultTime.UpperLower = True
        '
        'gMskMinTime
        '
        Me.gMskMinTime.BackColor = System.Drawing.SystemColors.Window
        Me.gMskMinTime.BorderStyle = CType(1, Short)
        Me.gMskMinTime.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gMskMinTime.FontBold = False
        Me.gMskMinTime.FontSize = CType(10, Short)
        Me.gMskMinTime.GEnabled = True
        Me.gMskMinTime.Location = New System.Drawing.Point(243, 3)
        Me.gMskMinTime.Mask = "##:##:##"
        Me.gMskMinTime.MaxLength = CType(0, Short)
        Me.gMskMinTime.Name = "gMskMinTime"
        Me.gMskMinTime.PasswordChar = ""
        Me.gMskMinTime.PromptInclude = True
        Me.gMskMinTime.Size = New System.Drawing.Size(97, 23)
        Me.gMskMinTime.TabIndex = 2
        Me.gMskMinTime.UpperLower = True
        '
        'gMskMaxTime
        '
        Me.gMskMaxTime.BackColor = System.Drawing.SystemColors.Window
        Me.gMskMaxTime.BorderStyle = CType(1, Short)
        Me.gMskMaxTime.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gMskMaxTime.FontBold = False
        Me.gMskMaxTime.FontSize = CType(10, Short)
        Me.gMskMaxTime.GEnabled = True
        Me.gMskMaxTime.Location = New System.Drawing.Point(243, 32)
        Me.gMskMaxTime.Mask = "##:##:##"
        Me.gMskMaxTime.MaxLength = CType(0, Short)
        Me.gMskMaxTime.Name = "gMskMaxTime"
        Me.gMskMaxTime.PasswordChar = ""
        Me.gMskMaxTime.PromptInclude = True
        Me.gMskMaxTime.Size = New System.Drawing.Size(97, 23)
        Me.gMskMaxTime.TabIndex = 5
        Me.gMskMaxTime.UpperLower = True
        '
        'gMskMaxDate
        '
        Me.gMskMaxDate.BackColor = System.Drawing.SystemColors.Window
        Me.gMskMaxDate.BorderStyle = CType(1, Short)
        Me.gMskMaxDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gMskMaxDate.FontBold = False
        Me.gMskMaxDate.FontSize = CType(10, Short)
        Me.gMskMaxDate.GEnabled = True
        Me.gMskMaxDate.Location = New System.Drawing.Point(128, 32)
        Me.gMskMaxDate.Mask = "##/##/####"
        Me.gMskMaxDate.MaxLength = CType(0, Short)
        Me.gMskMaxDate.Name = "gMskMaxDate"
        Me.gMskMaxDate.PasswordChar = Nothing
        Me.gMskMaxDate.PromptInclude = True
        Me.gMskMaxDate.Size = New System.Drawing.Size(109, 23)
        Me.gMskMaxDate.TabIndex = 4
        Me.gMskMaxDate.UpperLower = True
        '
        'lblMinDateTime
        '
        Me.lblMinDateTime.AutoSize = True
        Me.lblMinDateTime.BackColor = System.Drawing.SystemColors.Control
        Me.lblMinDateTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMinDateTime.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMinDateTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMinDateTime.Location = New System.Drawing.Point(3, 6)
        Me.lblMinDateTime.Name = "lblMinDateTime"
        Me.lblMinDateTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMinDateTime.Size = New System.Drawing.Size(63, 16)
        Me.lblMinDateTime.TabIndex = 0
        Me.lblMinDateTime.Text = "Min Date:"
        '
        'gMskMinDate
        '
        Me.gMskMinDate.BackColor = System.Drawing.SystemColors.Window
        Me.gMskMinDate.BorderStyle = CType(1, Short)
        Me.gMskMinDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gMskMinDate.FontBold = False
        Me.gMskMinDate.FontSize = CType(10, Short)
        Me.gMskMinDate.GEnabled = True
        Me.gMskMinDate.Location = New System.Drawing.Point(128, 3)
        Me.gMskMinDate.Mask = "##/##/####"
        Me.gMskMinDate.MaxLength = CType(0, Short)
        Me.gMskMinDate.Name = "gMskMinDate"
        Me.gMskMinDate.PasswordChar = Nothing
        Me.gMskMinDate.PromptInclude = True
        Me.gMskMinDate.Size = New System.Drawing.Size(109, 23)
        Me.gMskMinDate.TabIndex = 1
        Me.gMskMinDate.UpperLower = True
        '
        'gMskDefaultDate
        '
        Me.gMskDefaultDate.BackColor = System.Drawing.SystemColors.Window
        Me.gMskDefaultDate.BorderStyle = CType(1, Short)
        Me.gMskDefaultDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gMskDefaultDate.FontBold = False
        Me.gMskDefaultDate.FontSize = CType(10, Short)
        Me.gMskDefaultDate.GEnabled = True
        Me.gMskDefaultDate.Location = New System.Drawing.Point(128, 61)
        Me.gMskDefaultDate.Mask = "##/##/####"
        Me.gMskDefaultDate.MaxLength = CType(0, Short)
        Me.gMskDefaultDate.Name = "gMskDefaultDate"
        Me.gMskDefaultDate.PasswordChar = Nothing
        Me.gMskDefaultDate.PromptInclude = True
        Me.gMskDefaultDate.Size = New System.Drawing.Size(109, 23)
        Me.gMskDefaultDate.TabIndex = 7
        Me.gMskDefaultDate.UpperLower = True
        '
        'lblMaxDateTime
        '
        Me.lblMaxDateTime.AutoSize = True
        Me.lblMaxDateTime.BackColor = System.Drawing.SystemColors.Control
        Me.lblMaxDateTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMaxDateTime.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxDateTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMaxDateTime.Location = New System.Drawing.Point(3, 35)
        Me.lblMaxDateTime.Name = "lblMaxDateTime"
        Me.lblMaxDateTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMaxDateTime.Size = New System.Drawing.Size(66, 16)
        Me.lblMaxDateTime.TabIndex = 3
        Me.lblMaxDateTime.Text = "Max Date:"
        '
        'lblDefaultDateTime
        '
        Me.lblDefaultDateTime.AutoSize = True
        Me.lblDefaultDateTime.BackColor = System.Drawing.SystemColors.Control
        Me.lblDefaultDateTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDefaultDateTime.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDefaultDateTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDefaultDateTime.Location = New System.Drawing.Point(3, 64)
        Me.lblDefaultDateTime.Name = "lblDefaultDateTime"
        Me.lblDefaultDateTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDefaultDateTime.Size = New System.Drawing.Size(83, 16)
        Me.lblDefaultDateTime.TabIndex = 6
        Me.lblDefaultDateTime.Text = "Default Date:"
        '
        'pnlType
        '
        Me.pnlType.AutoSize = True
        Me.pnlType.Controls.Add(Me.chkVisible)
        Me.pnlType.Controls.Add(Me.chkPersonalData)
        Me.pnlType.Controls.Add(Me.GEComboType)
        Me.pnlType.Controls.Add(Me.FlowLayoutPanel1)
        Me.pnlType.Controls.Add(Me.lblType)
        Me.pnlType.Controls.Add(Me.cmdNamesManager)
        Me.pnlType.Controls.Add(Me.mskLabel)
        Me.pnlType.Controls.Add(Me.lblLabel)
        Me.pnlType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlType.Location = New System.Drawing.Point(3, 3)
        Me.pnlType.Name = "pnlType"
        Me.pnlType.Size = New System.Drawing.Size(763, 87)
        Me.pnlType.TabIndex = 0
        '
        'chkPersonalData
        '
        Me.chkPersonalData.AutoSize = True
        Me.chkPersonalData.Location = New System.Drawing.Point(131, 64)
        Me.chkPersonalData.Name = "chkPersonalData"
        Me.chkPersonalData.Size = New System.Drawing.Size(102, 20)
        Me.chkPersonalData.TabIndex = 6
        Me.chkPersonalData.Text = "PersonalData"
        Me.chkPersonalData.UseVisualStyleBackColor = True
        '
        'GEComboType
        '
        Me.GEComboType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GEComboType.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GEComboType.BoundText = ""
        Me.GEComboType.DatabaseName = Nothing
        Me.GEComboType.Domain = "0"
        Me.GEComboType.EmptyAllowed = False
        Me.GEComboType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GEComboType.FontSize = 10
        Me.GEComboType.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GEComboType.GEnabled = True
        Me.GEComboType.Language = Nothing
        Me.GEComboType.Location = New System.Drawing.Point(131, 36)
        Me.GEComboType.Name = "GEComboType"
        Me.GEComboType.Size = New System.Drawing.Size(595, 24)
        Me.GEComboType.TabIndex = 4
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.AutoSize = True
        Me.FlowLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(128, 58)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(0, 0)
        Me.FlowLayoutPanel1.TabIndex = 5
        '
        'chkVisible
        '
        Me.chkVisible.AutoSize = True
        Me.chkVisible.BackColor = System.Drawing.SystemColors.Control
        Me.chkVisible.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkVisible.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkVisible.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkVisible.Location = New System.Drawing.Point(390, 64)
        Me.chkVisible.Name = "chkVisible"
        Me.chkVisible.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkVisible.Size = New System.Drawing.Size(64, 20)
        Me.chkVisible.TabIndex = 1
        Me.chkVisible.Text = "Visible"
        Me.chkVisible.UseVisualStyleBackColor = False
        '
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.BackColor = System.Drawing.SystemColors.Control
        Me.lblType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblType.Location = New System.Drawing.Point(3, 36)
        Me.lblType.Name = "lblType"
        Me.lblType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblType.Size = New System.Drawing.Size(45, 16)
        Me.lblType.TabIndex = 3
        Me.lblType.Text = "&Type :"
        '
        'cmdNamesManager
        '
        Me.cmdNamesManager.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNamesManager.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNamesManager.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNamesManager.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNamesManager.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNamesManager.Image = CType(resources.GetObject("cmdNamesManager.Image"), System.Drawing.Image)
        Me.cmdNamesManager.Location = New System.Drawing.Point(732, 4)
        Me.cmdNamesManager.Name = "cmdNamesManager"
        Me.cmdNamesManager.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNamesManager.Size = New System.Drawing.Size(25, 23)
        Me.cmdNamesManager.TabIndex = 2
        Me.cmdNamesManager.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdNamesManager.UseVisualStyleBackColor = True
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
        Me.mskLabel.Location = New System.Drawing.Point(131, 4)
        Me.mskLabel.Mask = Nothing
        Me.mskLabel.MaxLength = CType(64, Short)
        Me.mskLabel.Name = "mskLabel"
        Me.mskLabel.PasswordChar = ""
        Me.mskLabel.PromptInclude = False
        Me.mskLabel.Size = New System.Drawing.Size(595, 23)
        Me.mskLabel.TabIndex = 1
        Me.mskLabel.UpperLower = True
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel.Location = New System.Drawing.Point(3, 4)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel.Size = New System.Drawing.Size(53, 16)
        Me.lblLabel.TabIndex = 0
        Me.lblLabel.Text = "&Libellé :"
        '
        '_SSTab1_TabPage1
        '
        Me._SSTab1_TabPage1.Controls.Add(Me.GEComboProcess)
        Me._SSTab1_TabPage1.Controls.Add(Me.lblProcessType)
        Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        Me._SSTab1_TabPage1.Size = New System.Drawing.Size(769, 755)
        Me._SSTab1_TabPage1.TabIndex = 1
        Me._SSTab1_TabPage1.Text = "Cont&rôle"
        '
        'GEComboProcess
        '
        Me.GEComboProcess.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GEComboProcess.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GEComboProcess.BoundText = ""
        Me.GEComboProcess.DatabaseName = Nothing
        Me.GEComboProcess.Domain = "0"
        Me.GEComboProcess.EmptyAllowed = False
        Me.GEComboProcess.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GEComboProcess.FontSize = 10
        Me.GEComboProcess.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GEComboProcess.GEnabled = True
        Me.GEComboProcess.Language = Nothing
        Me.GEComboProcess.Location = New System.Drawing.Point(134, 28)
        Me.GEComboProcess.Name = "GEComboProcess"
        Me.GEComboProcess.Size = New System.Drawing.Size(628, 24)
        Me.GEComboProcess.TabIndex = 23
        '
        'lblProcessType
        '
        Me.lblProcessType.AutoSize = True
        Me.lblProcessType.BackColor = System.Drawing.SystemColors.Control
        Me.lblProcessType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProcessType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProcessType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProcessType.Location = New System.Drawing.Point(27, 28)
        Me.lblProcessType.Name = "lblProcessType"
        Me.lblProcessType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProcessType.Size = New System.Drawing.Size(45, 16)
        Me.lblProcessType.TabIndex = 22
        Me.lblProcessType.Text = "T&ype :"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(530, 879)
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
        Me.cmdCancel.Location = New System.Drawing.Point(617, 879)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'fraId
        '
        Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraId.BackColor = System.Drawing.SystemColors.Control
        Me.fraId.Controls.Add(Me.lblCompanyCodeValue)
        Me.fraId.Controls.Add(Me.lblCompanyCode)
        Me.fraId.Controls.Add(Me.picInfo)
        Me.fraId.Controls.Add(Me.mskCode)
        Me.fraId.Controls.Add(Me.lblCodeValue)
        Me.fraId.Controls.Add(Me.lblCode)
        Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraId.Location = New System.Drawing.Point(8, 0)
        Me.fraId.Name = "fraId"
        Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraId.Size = New System.Drawing.Size(776, 57)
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
        Me.lblCompanyCodeValue.Location = New System.Drawing.Point(356, 25)
        Me.lblCompanyCodeValue.Name = "lblCompanyCodeValue"
        Me.lblCompanyCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyCodeValue.Size = New System.Drawing.Size(77, 16)
        Me.lblCompanyCodeValue.TabIndex = 3
        Me.lblCompanyCodeValue.Text = "CompanyCode"
        '
        'lblCompanyCode
        '
        Me.lblCompanyCode.AutoSize = True
        Me.lblCompanyCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompanyCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompanyCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompanyCode.Location = New System.Drawing.Point(251, 25)
        Me.lblCompanyCode.Name = "lblCompanyCode"
        Me.lblCompanyCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyCode.Size = New System.Drawing.Size(99, 16)
        Me.lblCompanyCode.TabIndex = 2
        Me.lblCompanyCode.Text = "CompanyCode :"
        '
        'picInfo
        '
        Me.picInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.picInfo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picInfo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picInfo.Image = CType(resources.GetObject("picInfo.Image"), System.Drawing.Image)
        Me.picInfo.Location = New System.Drawing.Point(735, 17)
        Me.picInfo.Name = "picInfo"
        Me.picInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picInfo.Size = New System.Drawing.Size(33, 33)
        Me.picInfo.TabIndex = 29
        Me.picInfo.TabStop = False
        '
        'mskCode
        '
        Me.mskCode.BackColor = System.Drawing.SystemColors.Window
        Me.mskCode.BorderStyle = CType(1, Short)
        Me.mskCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskCode.FontBold = False
        Me.mskCode.FontSize = CType(10, Short)
        Me.mskCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.mskCode.GEnabled = True
        Me.mskCode.Location = New System.Drawing.Point(137, 22)
        Me.mskCode.Mask = "AAAAA"
        Me.mskCode.MaxLength = CType(0, Short)
        Me.mskCode.Name = "mskCode"
        Me.mskCode.PasswordChar = ""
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
        Me.lblCodeValue.Location = New System.Drawing.Point(141, 24)
        Me.lblCodeValue.Name = "lblCodeValue"
        Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodeValue.Size = New System.Drawing.Size(77, 21)
        Me.lblCodeValue.TabIndex = 4
        Me.lblCodeValue.Text = "code"
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCode.Location = New System.Drawing.Point(20, 25)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCode.Size = New System.Drawing.Size(46, 16)
        Me.lblCode.TabIndex = 0
        Me.lblCode.Text = "&Code :"
        '
        'mdiMoreInfo
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(791, 913)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.fraId)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Name = "mdiMoreInfo"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Information complémentaire"
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutCaptureAttribute.ResumeLayout(False)
        Me.TableLayoutCaptureAttribute.PerformLayout()
        Me.TableLayoutText.ResumeLayout(False)
        Me.panelListHeader.ResumeLayout(False)
        Me.panelListHeader.PerformLayout()
        CType(Me.gComboList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelTextDefault.ResumeLayout(False)
        Me.panelTextDefault.PerformLayout()
        CType(Me.gMskDefaultText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelStringFormat.ResumeLayout(False)
        Me.panelStringFormat.PerformLayout()
        CType(Me.gMskConstraint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelStringHeader.ResumeLayout(False)
        Me.TableLayoutTextLength.ResumeLayout(False)
        Me.panelMaxLength.ResumeLayout(False)
        Me.panelMaxLength.PerformLayout()
        CType(Me.gNumMaxLength, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelMinLength.ResumeLayout(False)
        Me.panelMinLength.PerformLayout()
        CType(Me.gNumMinLength, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelBoolean.ResumeLayout(False)
        Me.panelBoolean.PerformLayout()
        Me.panelNumeric.ResumeLayout(False)
        Me.panelNumeric.PerformLayout()
        CType(Me.gNumDefaultValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gNumMaxValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gNumMinValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelPerformance.ResumeLayout(False)
        Me.panelPerformance.PerformLayout()
        CType(Me.gComboCalendar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelDateTime.ResumeLayout(False)
        Me.panelDateTime.PerformLayout()
        CType(Me.gMskDefaultTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gMskMinTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gMskMaxTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gMskMaxDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gMskMinDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gMskDefaultDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlType.ResumeLayout(False)
        Me.pnlType.PerformLayout()
        CType(Me.GEComboType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage1.ResumeLayout(False)
        Me._SSTab1_TabPage1.PerformLayout()
        CType(Me.GEComboProcess, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraId.ResumeLayout(False)
        Me.fraId.PerformLayout()
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class

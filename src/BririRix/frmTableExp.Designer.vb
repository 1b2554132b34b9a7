Partial Class frmTableExp
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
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
	Public WithEvents txtEndSectionTag As System.Windows.Forms.TextBox
	Public WithEvents txtStartSectionTag As System.Windows.Forms.TextBox
	Public WithEvents GcmbWorkingDate As System.Windows.Forms.ComboBox
	Public WithEvents GSelLimit As GXSelector.GSelector
	Public WithEvents GSelLine As GXSelector.GSelector
	Public WithEvents GcmbTypeExp As GXECombo.GECombo
	Public WithEvents GNumOffset As GXNumeric.GNumeric
	Public WithEvents GcmbHealLineType As GXECombo.GECombo
	Public WithEvents lblHeadLineType As System.Windows.Forms.Label
	Public WithEvents lblEndSectionTag As System.Windows.Forms.Label
	Public WithEvents lblStartSectionTag As System.Windows.Forms.Label
	Public WithEvents lblDays As System.Windows.Forms.Label
	Public WithEvents lblOffset As System.Windows.Forms.Label
	Public WithEvents lblTypeExp As System.Windows.Forms.Label
	Public WithEvents lblWorkingDate As System.Windows.Forms.Label
	Public WithEvents lblLimit As System.Windows.Forms.Label
	Public WithEvents lblLine As System.Windows.Forms.Label
	Public WithEvents fraParam As System.Windows.Forms.GroupBox
	Public WithEvents txtLabel As System.Windows.Forms.TextBox
	Public WithEvents picExe As System.Windows.Forms.PictureBox
	Public WithEvents mskCode As GXMask.GMask
	Public WithEvents lblLabel As System.Windows.Forms.Label
	Public WithEvents lblCodeValue As System.Windows.Forms.Label
	Public WithEvents lblCode As System.Windows.Forms.Label
	Public WithEvents fraIdentification As System.Windows.Forms.GroupBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents updOffset As System.Windows.Forms.VScrollBar
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTableExp))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraParam = New System.Windows.Forms.GroupBox()
        Me.updOffset = New System.Windows.Forms.VScrollBar()
        Me.txtEndSectionTag = New System.Windows.Forms.TextBox()
        Me.txtStartSectionTag = New System.Windows.Forms.TextBox()
        Me.GcmbWorkingDate = New System.Windows.Forms.ComboBox()
        Me.GSelLimit = New GXSelector.GSelector()
        Me.GSelLine = New GXSelector.GSelector()
        Me.GcmbTypeExp = New GXECombo.GECombo()
        Me.GNumOffset = New GXNumeric.GNumeric()
        Me.GcmbHealLineType = New GXECombo.GECombo()
        Me.lblHeadLineType = New System.Windows.Forms.Label()
        Me.lblEndSectionTag = New System.Windows.Forms.Label()
        Me.lblStartSectionTag = New System.Windows.Forms.Label()
        Me.lblDays = New System.Windows.Forms.Label()
        Me.lblOffset = New System.Windows.Forms.Label()
        Me.lblTypeExp = New System.Windows.Forms.Label()
        Me.lblWorkingDate = New System.Windows.Forms.Label()
        Me.lblLimit = New System.Windows.Forms.Label()
        Me.lblLine = New System.Windows.Forms.Label()
        Me.fraIdentification = New System.Windows.Forms.GroupBox()
        Me.txtLabel = New System.Windows.Forms.TextBox()
        Me.picExe = New System.Windows.Forms.PictureBox()
        Me.mskCode = New GXMask.GMask()
        Me.lblLabel = New System.Windows.Forms.Label()
        Me.lblCodeValue = New System.Windows.Forms.Label()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.fraParam.SuspendLayout()
        CType(Me.GSelLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GSelLine, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GcmbTypeExp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GNumOffset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GcmbHealLineType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraIdentification.SuspendLayout()
        CType(Me.picExe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraParam
        '
        Me.fraParam.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraParam.BackColor = System.Drawing.SystemColors.Control
        Me.fraParam.Controls.Add(Me.updOffset)
        Me.fraParam.Controls.Add(Me.txtEndSectionTag)
        Me.fraParam.Controls.Add(Me.txtStartSectionTag)
        Me.fraParam.Controls.Add(Me.GcmbWorkingDate)
        Me.fraParam.Controls.Add(Me.GSelLimit)
        Me.fraParam.Controls.Add(Me.GSelLine)
        Me.fraParam.Controls.Add(Me.GcmbTypeExp)
        Me.fraParam.Controls.Add(Me.GNumOffset)
        Me.fraParam.Controls.Add(Me.GcmbHealLineType)
        Me.fraParam.Controls.Add(Me.lblHeadLineType)
        Me.fraParam.Controls.Add(Me.lblEndSectionTag)
        Me.fraParam.Controls.Add(Me.lblStartSectionTag)
        Me.fraParam.Controls.Add(Me.lblDays)
        Me.fraParam.Controls.Add(Me.lblOffset)
        Me.fraParam.Controls.Add(Me.lblTypeExp)
        Me.fraParam.Controls.Add(Me.lblWorkingDate)
        Me.fraParam.Controls.Add(Me.lblLimit)
        Me.fraParam.Controls.Add(Me.lblLine)
        Me.fraParam.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraParam.Location = New System.Drawing.Point(10, 65)
        Me.fraParam.Name = "fraParam"
        Me.fraParam.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraParam.Size = New System.Drawing.Size(581, 289)
        Me.fraParam.TabIndex = 7
        Me.fraParam.TabStop = False
        Me.fraParam.UseCompatibleTextRendering = True
        '
        'updOffset
        '
        Me.updOffset.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.updOffset.Enabled = False
        Me.updOffset.Location = New System.Drawing.Point(492, 58)
        Me.updOffset.Maximum = 999999
        Me.updOffset.Minimum = -999999
        Me.updOffset.Name = "updOffset"
        Me.updOffset.Size = New System.Drawing.Size(16, 24)
        Me.updOffset.TabIndex = 28
        '
        'txtEndSectionTag
        '
        Me.txtEndSectionTag.AcceptsReturn = True
        Me.txtEndSectionTag.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEndSectionTag.BackColor = System.Drawing.SystemColors.Window
        Me.txtEndSectionTag.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtEndSectionTag.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEndSectionTag.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtEndSectionTag.Location = New System.Drawing.Point(145, 248)
        Me.txtEndSectionTag.MaxLength = 0
        Me.txtEndSectionTag.Name = "txtEndSectionTag"
        Me.txtEndSectionTag.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtEndSectionTag.Size = New System.Drawing.Size(362, 22)
        Me.txtEndSectionTag.TabIndex = 23
        '
        'txtStartSectionTag
        '
        Me.txtStartSectionTag.AcceptsReturn = True
        Me.txtStartSectionTag.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStartSectionTag.BackColor = System.Drawing.SystemColors.Window
        Me.txtStartSectionTag.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStartSectionTag.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStartSectionTag.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtStartSectionTag.Location = New System.Drawing.Point(145, 219)
        Me.txtStartSectionTag.MaxLength = 0
        Me.txtStartSectionTag.Name = "txtStartSectionTag"
        Me.txtStartSectionTag.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStartSectionTag.Size = New System.Drawing.Size(362, 22)
        Me.txtStartSectionTag.TabIndex = 21
        '
        'GcmbWorkingDate
        '
        Me.GcmbWorkingDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcmbWorkingDate.BackColor = System.Drawing.SystemColors.Control
        Me.GcmbWorkingDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.GcmbWorkingDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GcmbWorkingDate.Enabled = False
        Me.GcmbWorkingDate.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GcmbWorkingDate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GcmbWorkingDate.Location = New System.Drawing.Point(145, 59)
        Me.GcmbWorkingDate.Name = "GcmbWorkingDate"
        Me.GcmbWorkingDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GcmbWorkingDate.Size = New System.Drawing.Size(215, 24)
        Me.GcmbWorkingDate.Sorted = True
        Me.GcmbWorkingDate.TabIndex = 10
        '
        'GSelLimit
        '
        Me.GSelLimit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GSelLimit.BackColor = System.Drawing.SystemColors.Window
        Me.GSelLimit.ButtonCaption = "..."
        Me.GSelLimit.ButtonEnabled = True
        Me.GSelLimit.ButtonFont = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GSelLimit.ButtonPicture = Nothing
        Me.GSelLimit.ButtonProportion = 10.0R
        Me.GSelLimit.ButtonVisible = True
        Me.GSelLimit.Code = ""
        Me.GSelLimit.CodeField = Nothing
        Me.GSelLimit.CodeProportion = 16.0R
        Me.GSelLimit.CodeUpperLower = False
        Me.GSelLimit.CodeVisible = True
        Me.GSelLimit.DSN = Nothing
        Me.GSelLimit.LabelField = Nothing
        Me.GSelLimit.Location = New System.Drawing.Point(145, 139)
        Me.GSelLimit.Mask = Nothing
        Me.GSelLimit.MaxLength = CType(5, Short)
        Me.GSelLimit.Name = "GSelLimit"
        Me.GSelLimit.Size = New System.Drawing.Size(362, 22)
        Me.GSelLimit.SQL = Nothing
        Me.GSelLimit.TabIndex = 17
        Me.GSelLimit.Tabul = False
        '
        'GSelLine
        '
        Me.GSelLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GSelLine.BackColor = System.Drawing.SystemColors.Window
        Me.GSelLine.ButtonCaption = "..."
        Me.GSelLine.ButtonEnabled = True
        Me.GSelLine.ButtonFont = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GSelLine.ButtonPicture = Nothing
        Me.GSelLine.ButtonProportion = 10.0R
        Me.GSelLine.ButtonVisible = True
        Me.GSelLine.Code = ""
        Me.GSelLine.CodeField = Nothing
        Me.GSelLine.CodeProportion = 16.0R
        Me.GSelLine.CodeUpperLower = False
        Me.GSelLine.CodeVisible = True
        Me.GSelLine.DSN = Nothing
        Me.GSelLine.LabelField = Nothing
        Me.GSelLine.Location = New System.Drawing.Point(145, 109)
        Me.GSelLine.Mask = Nothing
        Me.GSelLine.MaxLength = CType(5, Short)
        Me.GSelLine.Name = "GSelLine"
        Me.GSelLine.Size = New System.Drawing.Size(362, 22)
        Me.GSelLine.SQL = Nothing
        Me.GSelLine.TabIndex = 15
        Me.GSelLine.Tabul = False
        '
        'GcmbTypeExp
        '
        Me.GcmbTypeExp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcmbTypeExp.BoundText = ""
        Me.GcmbTypeExp.DatabaseName = Nothing
        Me.GcmbTypeExp.Domain = "0"
        Me.GcmbTypeExp.EmptyAllowed = False
        Me.GcmbTypeExp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GcmbTypeExp.FontSize = 10
        Me.GcmbTypeExp.GEnabled = True
        Me.GcmbTypeExp.Language = Nothing
        Me.GcmbTypeExp.Location = New System.Drawing.Point(145, 26)
        Me.GcmbTypeExp.Name = "GcmbTypeExp"
        Me.GcmbTypeExp.Size = New System.Drawing.Size(362, 29)
        Me.GcmbTypeExp.TabIndex = 26
        '
        'GNumOffset
        '
        Me.GNumOffset.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GNumOffset.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.GNumOffset.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GNumOffset.FontSize = CType(10, Short)
        Me.GNumOffset.GAllowEmpty = False
        Me.GNumOffset.GEnabled = False
        Me.GNumOffset.Location = New System.Drawing.Point(441, 58)
        Me.GNumOffset.Name = "GNumOffset"
        Me.GNumOffset.Negative = False
        Me.GNumOffset.Size = New System.Drawing.Size(49, 23)
        Me.GNumOffset.TabIndex = 12
        Me.GNumOffset.ViewFormat = ""
        '
        'GcmbHealLineType
        '
        Me.GcmbHealLineType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcmbHealLineType.BoundText = ""
        Me.GcmbHealLineType.DatabaseName = Nothing
        Me.GcmbHealLineType.Domain = "0"
        Me.GcmbHealLineType.EmptyAllowed = False
        Me.GcmbHealLineType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GcmbHealLineType.FontSize = 10
        Me.GcmbHealLineType.GEnabled = True
        Me.GcmbHealLineType.Language = Nothing
        Me.GcmbHealLineType.Location = New System.Drawing.Point(145, 190)
        Me.GcmbHealLineType.Name = "GcmbHealLineType"
        Me.GcmbHealLineType.Size = New System.Drawing.Size(362, 28)
        Me.GcmbHealLineType.TabIndex = 19
        '
        'lblHeadLineType
        '
        Me.lblHeadLineType.AutoSize = True
        Me.lblHeadLineType.BackColor = System.Drawing.SystemColors.Control
        Me.lblHeadLineType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHeadLineType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeadLineType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblHeadLineType.Location = New System.Drawing.Point(16, 192)
        Me.lblHeadLineType.Name = "lblHeadLineType"
        Me.lblHeadLineType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHeadLineType.Size = New System.Drawing.Size(110, 16)
        Me.lblHeadLineType.TabIndex = 18
        Me.lblHeadLineType.Text = "lblHeadLineType :"
        '
        'lblEndSectionTag
        '
        Me.lblEndSectionTag.AutoSize = True
        Me.lblEndSectionTag.BackColor = System.Drawing.SystemColors.Control
        Me.lblEndSectionTag.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEndSectionTag.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndSectionTag.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEndSectionTag.Location = New System.Drawing.Point(15, 250)
        Me.lblEndSectionTag.Name = "lblEndSectionTag"
        Me.lblEndSectionTag.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEndSectionTag.Size = New System.Drawing.Size(115, 16)
        Me.lblEndSectionTag.TabIndex = 22
        Me.lblEndSectionTag.Text = "lblEndSectionTag :"
        '
        'lblStartSectionTag
        '
        Me.lblStartSectionTag.AutoSize = True
        Me.lblStartSectionTag.BackColor = System.Drawing.SystemColors.Control
        Me.lblStartSectionTag.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStartSectionTag.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartSectionTag.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartSectionTag.Location = New System.Drawing.Point(15, 221)
        Me.lblStartSectionTag.Name = "lblStartSectionTag"
        Me.lblStartSectionTag.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStartSectionTag.Size = New System.Drawing.Size(122, 16)
        Me.lblStartSectionTag.TabIndex = 20
        Me.lblStartSectionTag.Text = "lblStartSectionTag :"
        '
        'lblDays
        '
        Me.lblDays.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDays.AutoSize = True
        Me.lblDays.BackColor = System.Drawing.SystemColors.Control
        Me.lblDays.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDays.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDays.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDays.Location = New System.Drawing.Point(518, 62)
        Me.lblDays.Name = "lblDays"
        Me.lblDays.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDays.Size = New System.Drawing.Size(48, 16)
        Me.lblDays.TabIndex = 13
        Me.lblDays.Text = "lblDays"
        '
        'lblOffset
        '
        Me.lblOffset.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOffset.AutoSize = True
        Me.lblOffset.BackColor = System.Drawing.SystemColors.Control
        Me.lblOffset.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOffset.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOffset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOffset.Location = New System.Drawing.Point(368, 62)
        Me.lblOffset.Name = "lblOffset"
        Me.lblOffset.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOffset.Size = New System.Drawing.Size(64, 16)
        Me.lblOffset.TabIndex = 11
        Me.lblOffset.Text = "lblOffset :"
        '
        'lblTypeExp
        '
        Me.lblTypeExp.AutoSize = True
        Me.lblTypeExp.BackColor = System.Drawing.SystemColors.Control
        Me.lblTypeExp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTypeExp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTypeExp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTypeExp.Location = New System.Drawing.Point(15, 29)
        Me.lblTypeExp.Name = "lblTypeExp"
        Me.lblTypeExp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTypeExp.Size = New System.Drawing.Size(78, 16)
        Me.lblTypeExp.TabIndex = 8
        Me.lblTypeExp.Text = "lblTypeExp :"
        '
        'lblWorkingDate
        '
        Me.lblWorkingDate.AutoSize = True
        Me.lblWorkingDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblWorkingDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWorkingDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWorkingDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWorkingDate.Location = New System.Drawing.Point(15, 61)
        Me.lblWorkingDate.Name = "lblWorkingDate"
        Me.lblWorkingDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWorkingDate.Size = New System.Drawing.Size(103, 16)
        Me.lblWorkingDate.TabIndex = 9
        Me.lblWorkingDate.Text = "lblWorkingDate :"
        '
        'lblLimit
        '
        Me.lblLimit.AutoSize = True
        Me.lblLimit.BackColor = System.Drawing.SystemColors.Control
        Me.lblLimit.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLimit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLimit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLimit.Location = New System.Drawing.Point(15, 139)
        Me.lblLimit.Name = "lblLimit"
        Me.lblLimit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLimit.Size = New System.Drawing.Size(57, 16)
        Me.lblLimit.TabIndex = 16
        Me.lblLimit.Text = "lblLimit :"
        '
        'lblLine
        '
        Me.lblLine.AutoSize = True
        Me.lblLine.BackColor = System.Drawing.SystemColors.Control
        Me.lblLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLine.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLine.Location = New System.Drawing.Point(15, 110)
        Me.lblLine.Name = "lblLine"
        Me.lblLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLine.Size = New System.Drawing.Size(53, 16)
        Me.lblLine.TabIndex = 14
        Me.lblLine.Text = "lblLine :"
        '
        'fraIdentification
        '
        Me.fraIdentification.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraIdentification.BackColor = System.Drawing.SystemColors.Control
        Me.fraIdentification.Controls.Add(Me.txtLabel)
        Me.fraIdentification.Controls.Add(Me.picExe)
        Me.fraIdentification.Controls.Add(Me.mskCode)
        Me.fraIdentification.Controls.Add(Me.lblLabel)
        Me.fraIdentification.Controls.Add(Me.lblCodeValue)
        Me.fraIdentification.Controls.Add(Me.lblCode)
        Me.fraIdentification.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraIdentification.Location = New System.Drawing.Point(10, 2)
        Me.fraIdentification.Name = "fraIdentification"
        Me.fraIdentification.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraIdentification.Size = New System.Drawing.Size(581, 58)
        Me.fraIdentification.TabIndex = 0
        Me.fraIdentification.TabStop = False
        Me.fraIdentification.Text = "fraIdentification"
        Me.fraIdentification.UseCompatibleTextRendering = True
        '
        'txtLabel
        '
        Me.txtLabel.AcceptsReturn = True
        Me.txtLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLabel.BackColor = System.Drawing.SystemColors.Window
        Me.txtLabel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLabel.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLabel.Location = New System.Drawing.Point(260, 21)
        Me.txtLabel.MaxLength = 0
        Me.txtLabel.Name = "txtLabel"
        Me.txtLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLabel.Size = New System.Drawing.Size(248, 22)
        Me.txtLabel.TabIndex = 5
        '
        'picExe
        '
        Me.picExe.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picExe.BackColor = System.Drawing.SystemColors.Control
        Me.picExe.Cursor = System.Windows.Forms.Cursors.Default
        Me.picExe.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picExe.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picExe.Image = CType(resources.GetObject("picExe.Image"), System.Drawing.Image)
        Me.picExe.Location = New System.Drawing.Point(528, 17)
        Me.picExe.Name = "picExe"
        Me.picExe.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picExe.Size = New System.Drawing.Size(33, 34)
        Me.picExe.TabIndex = 6
        Me.picExe.TabStop = False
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
        Me.mskCode.Location = New System.Drawing.Point(76, 21)
        Me.mskCode.Mask = "AAAAA"
        Me.mskCode.MaxLength = CType(0, Short)
        Me.mskCode.Name = "mskCode"
        Me.mskCode.PasswordChar = ""
        Me.mskCode.PromptInclude = False
        Me.mskCode.Size = New System.Drawing.Size(69, 23)
        Me.mskCode.TabIndex = 2
        Me.mskCode.UpperLower = False
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel.Location = New System.Drawing.Point(190, 25)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel.Size = New System.Drawing.Size(51, 16)
        Me.lblLabel.TabIndex = 4
        Me.lblLabel.Text = "lblLabel"
        '
        'lblCodeValue
        '
        Me.lblCodeValue.AutoSize = True
        Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCodeValue.Location = New System.Drawing.Point(75, 26)
        Me.lblCodeValue.Name = "lblCodeValue"
        Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodeValue.Size = New System.Drawing.Size(90, 16)
        Me.lblCodeValue.TabIndex = 3
        Me.lblCodeValue.Text = "lblCodeValue"
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCode.Location = New System.Drawing.Point(17, 25)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCode.Size = New System.Drawing.Size(50, 16)
        Me.lblCode.TabIndex = 1
        Me.lblCode.Text = "lblCode"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(490, 369)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(101, 27)
        Me.cmdCancel.TabIndex = 25
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(383, 369)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(101, 27)
        Me.cmdOK.TabIndex = 24
        Me.cmdOK.Text = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frmTableExp
        '
        Me.AcceptButton = Me.cmdOK
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(598, 408)
        Me.Controls.Add(Me.fraParam)
        Me.Controls.Add(Me.fraIdentification)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTableExp"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WorkingDate"
        Me.fraParam.ResumeLayout(False)
        Me.fraParam.PerformLayout()
        CType(Me.GSelLimit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GSelLine, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GcmbTypeExp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GNumOffset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GcmbHealLineType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraIdentification.ResumeLayout(False)
        Me.fraIdentification.PerformLayout()
        CType(Me.picExe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class

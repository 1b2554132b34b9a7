<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBatch
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents cmdRun As System.Windows.Forms.Button
    Public WithEvents txtLabel As System.Windows.Forms.TextBox
    Public WithEvents picExe As System.Windows.Forms.PictureBox
    Public WithEvents mskCode As GXMask.GMask
    Public WithEvents lblLabel As System.Windows.Forms.Label
    Public WithEvents lblCodeValue As System.Windows.Forms.Label
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents fraIdentification As System.Windows.Forms.GroupBox
    Public WithEvents lblMove As System.Windows.Forms.Label
    Public WithEvents List As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Public WithEvents cmdAdd As System.Windows.Forms.Button
    Public WithEvents cmdDelete As System.Windows.Forms.Button
    Public WithEvents cmdUp As System.Windows.Forms.Button
    Public WithEvents cmdDown As System.Windows.Forms.Button
    Public WithEvents TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents lblShellCmd As System.Windows.Forms.Label
    Public WithEvents chkAllowAutomatic As System.Windows.Forms.CheckBox
    Public WithEvents cmdExploreBatchPath As System.Windows.Forms.Button
    Public WithEvents txtBatchPath As System.Windows.Forms.TextBox
    Public WithEvents GSelPathLine As GXSelector.GSelector
    Public WithEvents lblAppendFile As System.Windows.Forms.Label
    Public WithEvents GcmbDefaultStartDate As GXECombo.GECombo
    Public WithEvents GcmbDefaultEndDate As GXECombo.GECombo
    Public WithEvents lblDefaultEndDate As System.Windows.Forms.Label
    Public WithEvents lblDefaultStartDate As System.Windows.Forms.Label
    Public WithEvents fraDefaultRunnigDates As System.Windows.Forms.GroupBox
    Public WithEvents txtShellCmd As System.Windows.Forms.TextBox
    Public WithEvents TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents cmdExploreArchive As System.Windows.Forms.Button
    Public WithEvents lstFiles As System.Windows.Forms.ListBox
    Public WithEvents lstHistory As System.Windows.Forms.ListBox
    Public WithEvents txtArchivePath As System.Windows.Forms.TextBox
    Public WithEvents lblFiles As System.Windows.Forms.Label
    Public WithEvents lblHistory As System.Windows.Forms.Label
    Public WithEvents lblArchivePath As System.Windows.Forms.Label
    Public WithEvents TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents SSTab As System.Windows.Forms.TabControl
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmbCulture As System.Windows.Forms.ComboBox
    Public WithEvents GcmbTraceLevel As GXECombo.GECombo
    Friend WithEvents cmbBatchPath As System.Windows.Forms.ComboBox
    Public WithEvents lblBatchPathLine As System.Windows.Forms.Label
    Public WithEvents lblBatchPath As System.Windows.Forms.Label
    Public WithEvents lblTraceLevel As System.Windows.Forms.Label
    Public WithEvents lblCulture As System.Windows.Forms.Label
    Friend WithEvents updDefaultStartDateOffset As System.Windows.Forms.NumericUpDown
    Public WithEvents lblDefaultStartDateOffset As System.Windows.Forms.Label
    Public WithEvents lblDefaultEndDateOffset As System.Windows.Forms.Label
    Friend WithEvents updDefaultEndDateOffset As System.Windows.Forms.NumericUpDown
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents cmdClear As System.Windows.Forms.Button
    Public WithEvents cmdView As System.Windows.Forms.Button
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents lblBatchLine As System.Windows.Forms.Label
    Friend WithEvents cmbEncodingMode As System.Windows.Forms.ComboBox
    Public WithEvents lblEncodingMode As System.Windows.Forms.Label
    Friend WithEvents cmbAppenFile As System.Windows.Forms.ComboBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBatch))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdRun = New System.Windows.Forms.Button
        Me.fraIdentification = New System.Windows.Forms.GroupBox
        Me.txtLabel = New System.Windows.Forms.TextBox
        Me.picExe = New System.Windows.Forms.PictureBox
        Me.mskCode = New GXMask.GMask
        Me.lblLabel = New System.Windows.Forms.Label
        Me.lblCodeValue = New System.Windows.Forms.Label
        Me.lblCode = New System.Windows.Forms.Label
        Me.SSTab = New System.Windows.Forms.TabControl
        Me.TabPage0 = New System.Windows.Forms.TabPage
        Me.lblMove = New System.Windows.Forms.Label
        Me.List = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdUp = New System.Windows.Forms.Button
        Me.cmdDown = New System.Windows.Forms.Button
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.txtShellCmd = New System.Windows.Forms.TextBox
        Me.lblShellCmd = New System.Windows.Forms.Label
        Me.chkAllowAutomatic = New System.Windows.Forms.CheckBox
        Me.fraDefaultRunnigDates = New System.Windows.Forms.GroupBox
        Me.lblDefaultEndDateOffset = New System.Windows.Forms.Label
        Me.lblDefaultStartDateOffset = New System.Windows.Forms.Label
        Me.updDefaultEndDateOffset = New System.Windows.Forms.NumericUpDown
        Me.updDefaultStartDateOffset = New System.Windows.Forms.NumericUpDown
        Me.GcmbDefaultStartDate = New GXECombo.GECombo
        Me.GcmbDefaultEndDate = New GXECombo.GECombo
        Me.lblDefaultEndDate = New System.Windows.Forms.Label
        Me.lblDefaultStartDate = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.cmbEncodingMode = New System.Windows.Forms.ComboBox
        Me.cmdExploreBatchPath = New System.Windows.Forms.Button
        Me.txtBatchPath = New System.Windows.Forms.TextBox
        Me.lblBatchPath = New System.Windows.Forms.Label
        Me.cmbBatchPath = New System.Windows.Forms.ComboBox
        Me.cmbCulture = New System.Windows.Forms.ComboBox
        Me.lblCulture = New System.Windows.Forms.Label
        Me.lblBatchPathLine = New System.Windows.Forms.Label
        Me.GSelPathLine = New GXSelector.GSelector
        Me.lblAppendFile = New System.Windows.Forms.Label
        Me.cmbAppenFile = New System.Windows.Forms.ComboBox
        Me.lblBatchLine = New System.Windows.Forms.Label
        Me.lblEncodingMode = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.lstHistory = New System.Windows.Forms.ListBox
        Me.lstFiles = New System.Windows.Forms.ListBox
        Me.lblHistory = New System.Windows.Forms.Label
        Me.lblFiles = New System.Windows.Forms.Label
        Me.GcmbTraceLevel = New GXECombo.GECombo
        Me.cmdClear = New System.Windows.Forms.Button
        Me.cmdExploreArchive = New System.Windows.Forms.Button
        Me.cmdView = New System.Windows.Forms.Button
        Me.txtArchivePath = New System.Windows.Forms.TextBox
        Me.lblTraceLevel = New System.Windows.Forms.Label
        Me.lblArchivePath = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.fraIdentification.SuspendLayout()
        CType(Me.picExe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTab.SuspendLayout()
        Me.TabPage0.SuspendLayout()
        CType(Me.List, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        Me.fraDefaultRunnigDates.SuspendLayout()
        CType(Me.updDefaultEndDateOffset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.updDefaultStartDateOffset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GcmbDefaultStartDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GcmbDefaultEndDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.GSelPathLine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.GcmbTraceLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdRun
        '
        Me.cmdRun.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRun.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRun.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRun.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRun.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRun.Location = New System.Drawing.Point(378, 374)
        Me.cmdRun.Name = "cmdRun"
        Me.cmdRun.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRun.Size = New System.Drawing.Size(101, 27)
        Me.cmdRun.TabIndex = 15
        Me.cmdRun.Text = "cmdRun"
        Me.cmdRun.UseVisualStyleBackColor = True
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
        Me.fraIdentification.Size = New System.Drawing.Size(568, 58)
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
        Me.txtLabel.Size = New System.Drawing.Size(256, 22)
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
        Me.picExe.Location = New System.Drawing.Point(529, 18)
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
        Me.mskCode.Location = New System.Drawing.Point(75, 22)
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
        'SSTab
        '
        Me.SSTab.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SSTab.Controls.Add(Me.TabPage0)
        Me.SSTab.Controls.Add(Me.TabPage1)
        Me.SSTab.Controls.Add(Me.TabPage2)
        Me.SSTab.Controls.Add(Me.TabPage3)
        Me.SSTab.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab.Location = New System.Drawing.Point(8, 69)
        Me.SSTab.Name = "SSTab"
        Me.SSTab.SelectedIndex = 0
        Me.SSTab.Size = New System.Drawing.Size(581, 295)
        Me.SSTab.TabIndex = 0
        '
        'TabPage0
        '
        Me.TabPage0.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage0.Controls.Add(Me.lblMove)
        Me.TabPage0.Controls.Add(Me.List)
        Me.TabPage0.Controls.Add(Me.cmdAdd)
        Me.TabPage0.Controls.Add(Me.cmdDelete)
        Me.TabPage0.Controls.Add(Me.cmdUp)
        Me.TabPage0.Controls.Add(Me.cmdDown)
        Me.TabPage0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TabPage0.Location = New System.Drawing.Point(4, 22)
        Me.TabPage0.Name = "TabPage0"
        Me.TabPage0.Size = New System.Drawing.Size(573, 269)
        Me.TabPage0.TabIndex = 0
        Me.TabPage0.Text = "Exports"
        '
        'lblMove
        '
        Me.lblMove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMove.BackColor = System.Drawing.SystemColors.Control
        Me.lblMove.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMove.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMove.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMove.Location = New System.Drawing.Point(462, 79)
        Me.lblMove.Name = "lblMove"
        Me.lblMove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMove.Size = New System.Drawing.Size(90, 23)
        Me.lblMove.TabIndex = 10
        Me.lblMove.Text = "lblMove"
        Me.lblMove.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'List
        '
        Me.List.AllowColMove = False
        Me.List.AllowColSelect = False
        Me.List.AllowFilter = False
        Me.List.AllowRowSelect = False
        Me.List.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.[False]
        Me.List.AllowSort = False
        Me.List.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.List.CaptionHeight = 17
        Me.List.ExtendRightColumn = True
        Me.List.FetchRowStyles = True
        Me.List.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.List.GroupByCaption = "Drag a column header here to group by that column"
        Me.List.Images.Add(CType(resources.GetObject("List.Images"), System.Drawing.Image))
        Me.List.Location = New System.Drawing.Point(18, 37)
        Me.List.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.List.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.List.Name = "List"
        Me.List.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.List.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.List.PreviewInfo.ZoomFactor = 75
        Me.List.PrintInfo.PageSettings = CType(resources.GetObject("List.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.List.RecordSelectors = False
        Me.List.RowHeight = 20
        Me.List.Size = New System.Drawing.Size(417, 199)
        Me.List.TabIndex = 8
        Me.List.PropBag = resources.GetString("List.PropBag")
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(460, 157)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(94, 27)
        Me.cmdAdd.TabIndex = 12
        Me.cmdAdd.Text = "cmdAdd"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(460, 202)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(94, 27)
        Me.cmdDelete.TabIndex = 13
        Me.cmdDelete.Text = "cmdDelete"
        Me.cmdDelete.UseVisualStyleBackColor = True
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
        Me.cmdUp.Location = New System.Drawing.Point(491, 38)
        Me.cmdUp.Name = "cmdUp"
        Me.cmdUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUp.Size = New System.Drawing.Size(32, 27)
        Me.cmdUp.TabIndex = 9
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
        Me.cmdDown.Location = New System.Drawing.Point(492, 108)
        Me.cmdDown.Name = "cmdDown"
        Me.cmdDown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDown.Size = New System.Drawing.Size(32, 27)
        Me.cmdDown.TabIndex = 11
        Me.cmdDown.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdDown.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.txtShellCmd)
        Me.TabPage1.Controls.Add(Me.lblShellCmd)
        Me.TabPage1.Controls.Add(Me.chkAllowAutomatic)
        Me.TabPage1.Controls.Add(Me.fraDefaultRunnigDates)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(573, 269)
        Me.TabPage1.TabIndex = 1
        Me.TabPage1.Text = "Parameters"
        '
        'txtShellCmd
        '
        Me.txtShellCmd.AcceptsReturn = True
        Me.txtShellCmd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtShellCmd.BackColor = System.Drawing.SystemColors.Window
        Me.txtShellCmd.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtShellCmd.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtShellCmd.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtShellCmd.Location = New System.Drawing.Point(166, 127)
        Me.txtShellCmd.MaxLength = 0
        Me.txtShellCmd.Name = "txtShellCmd"
        Me.txtShellCmd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtShellCmd.Size = New System.Drawing.Size(351, 22)
        Me.txtShellCmd.TabIndex = 53
        '
        'lblShellCmd
        '
        Me.lblShellCmd.AutoSize = True
        Me.lblShellCmd.BackColor = System.Drawing.SystemColors.Control
        Me.lblShellCmd.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblShellCmd.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShellCmd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblShellCmd.Location = New System.Drawing.Point(15, 129)
        Me.lblShellCmd.Name = "lblShellCmd"
        Me.lblShellCmd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblShellCmd.Size = New System.Drawing.Size(84, 16)
        Me.lblShellCmd.TabIndex = 2
        Me.lblShellCmd.Text = "lblShellCmd :"
        '
        'chkAllowAutomatic
        '
        Me.chkAllowAutomatic.BackColor = System.Drawing.SystemColors.Control
        Me.chkAllowAutomatic.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAllowAutomatic.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllowAutomatic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAllowAutomatic.Location = New System.Drawing.Point(166, 160)
        Me.chkAllowAutomatic.Name = "chkAllowAutomatic"
        Me.chkAllowAutomatic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAllowAutomatic.Size = New System.Drawing.Size(351, 20)
        Me.chkAllowAutomatic.TabIndex = 54
        Me.chkAllowAutomatic.Text = "chkAllowAutomatic"
        Me.chkAllowAutomatic.UseVisualStyleBackColor = False
        '
        'fraDefaultRunnigDates
        '
        Me.fraDefaultRunnigDates.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraDefaultRunnigDates.BackColor = System.Drawing.SystemColors.Control
        Me.fraDefaultRunnigDates.Controls.Add(Me.lblDefaultEndDateOffset)
        Me.fraDefaultRunnigDates.Controls.Add(Me.lblDefaultStartDateOffset)
        Me.fraDefaultRunnigDates.Controls.Add(Me.updDefaultEndDateOffset)
        Me.fraDefaultRunnigDates.Controls.Add(Me.updDefaultStartDateOffset)
        Me.fraDefaultRunnigDates.Controls.Add(Me.GcmbDefaultStartDate)
        Me.fraDefaultRunnigDates.Controls.Add(Me.GcmbDefaultEndDate)
        Me.fraDefaultRunnigDates.Controls.Add(Me.lblDefaultEndDate)
        Me.fraDefaultRunnigDates.Controls.Add(Me.lblDefaultStartDate)
        Me.fraDefaultRunnigDates.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraDefaultRunnigDates.Location = New System.Drawing.Point(3, 11)
        Me.fraDefaultRunnigDates.Name = "fraDefaultRunnigDates"
        Me.fraDefaultRunnigDates.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraDefaultRunnigDates.Size = New System.Drawing.Size(563, 86)
        Me.fraDefaultRunnigDates.TabIndex = 1
        Me.fraDefaultRunnigDates.TabStop = False
        Me.fraDefaultRunnigDates.Text = "fraDefaultRunnigDates"
        Me.fraDefaultRunnigDates.UseCompatibleTextRendering = True
        '
        'lblDefaultEndDateOffset
        '
        Me.lblDefaultEndDateOffset.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDefaultEndDateOffset.BackColor = System.Drawing.SystemColors.Control
        Me.lblDefaultEndDateOffset.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDefaultEndDateOffset.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDefaultEndDateOffset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDefaultEndDateOffset.Location = New System.Drawing.Point(436, 55)
        Me.lblDefaultEndDateOffset.Name = "lblDefaultEndDateOffset"
        Me.lblDefaultEndDateOffset.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDefaultEndDateOffset.Size = New System.Drawing.Size(25, 20)
        Me.lblDefaultEndDateOffset.TabIndex = 5
        Me.lblDefaultEndDateOffset.Text = "N="
        '
        'lblDefaultStartDateOffset
        '
        Me.lblDefaultStartDateOffset.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDefaultStartDateOffset.BackColor = System.Drawing.SystemColors.Control
        Me.lblDefaultStartDateOffset.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDefaultStartDateOffset.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDefaultStartDateOffset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDefaultStartDateOffset.Location = New System.Drawing.Point(436, 26)
        Me.lblDefaultStartDateOffset.Name = "lblDefaultStartDateOffset"
        Me.lblDefaultStartDateOffset.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDefaultStartDateOffset.Size = New System.Drawing.Size(25, 20)
        Me.lblDefaultStartDateOffset.TabIndex = 5
        Me.lblDefaultStartDateOffset.Text = "N="
        '
        'updDefaultEndDateOffset
        '
        Me.updDefaultEndDateOffset.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.updDefaultEndDateOffset.Location = New System.Drawing.Point(465, 52)
        Me.updDefaultEndDateOffset.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.updDefaultEndDateOffset.Name = "updDefaultEndDateOffset"
        Me.updDefaultEndDateOffset.Size = New System.Drawing.Size(49, 23)
        Me.updDefaultEndDateOffset.TabIndex = 2
        '
        'updDefaultStartDateOffset
        '
        Me.updDefaultStartDateOffset.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.updDefaultStartDateOffset.Location = New System.Drawing.Point(465, 22)
        Me.updDefaultStartDateOffset.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.updDefaultStartDateOffset.Name = "updDefaultStartDateOffset"
        Me.updDefaultStartDateOffset.Size = New System.Drawing.Size(49, 23)
        Me.updDefaultStartDateOffset.TabIndex = 2
        '
        'GcmbDefaultStartDate
        '
        Me.GcmbDefaultStartDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcmbDefaultStartDate.BoundText = ""
        Me.GcmbDefaultStartDate.DatabaseName = Nothing
        Me.GcmbDefaultStartDate.Domain = "0"
        Me.GcmbDefaultStartDate.EmptyAllowed = False
        Me.GcmbDefaultStartDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GcmbDefaultStartDate.FontSize = 10
        Me.GcmbDefaultStartDate.GEnabled = True
        Me.GcmbDefaultStartDate.Language = Nothing
        Me.GcmbDefaultStartDate.Location = New System.Drawing.Point(163, 22)
        Me.GcmbDefaultStartDate.Name = "GcmbDefaultStartDate"
        Me.GcmbDefaultStartDate.Size = New System.Drawing.Size(351, 24)
        Me.GcmbDefaultStartDate.TabIndex = 1
        '
        'GcmbDefaultEndDate
        '
        Me.GcmbDefaultEndDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcmbDefaultEndDate.BoundText = ""
        Me.GcmbDefaultEndDate.DatabaseName = Nothing
        Me.GcmbDefaultEndDate.Domain = "0"
        Me.GcmbDefaultEndDate.EmptyAllowed = False
        Me.GcmbDefaultEndDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GcmbDefaultEndDate.FontSize = 10
        Me.GcmbDefaultEndDate.GEnabled = True
        Me.GcmbDefaultEndDate.Language = Nothing
        Me.GcmbDefaultEndDate.Location = New System.Drawing.Point(163, 52)
        Me.GcmbDefaultEndDate.Name = "GcmbDefaultEndDate"
        Me.GcmbDefaultEndDate.Size = New System.Drawing.Size(351, 24)
        Me.GcmbDefaultEndDate.TabIndex = 4
        '
        'lblDefaultEndDate
        '
        Me.lblDefaultEndDate.AutoSize = True
        Me.lblDefaultEndDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblDefaultEndDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDefaultEndDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDefaultEndDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDefaultEndDate.Location = New System.Drawing.Point(12, 52)
        Me.lblDefaultEndDate.Name = "lblDefaultEndDate"
        Me.lblDefaultEndDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDefaultEndDate.Size = New System.Drawing.Size(117, 16)
        Me.lblDefaultEndDate.TabIndex = 3
        Me.lblDefaultEndDate.Text = "lblDefaultEndDate :"
        '
        'lblDefaultStartDate
        '
        Me.lblDefaultStartDate.AutoSize = True
        Me.lblDefaultStartDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblDefaultStartDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDefaultStartDate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDefaultStartDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDefaultStartDate.Location = New System.Drawing.Point(13, 23)
        Me.lblDefaultStartDate.Name = "lblDefaultStartDate"
        Me.lblDefaultStartDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDefaultStartDate.Size = New System.Drawing.Size(124, 16)
        Me.lblDefaultStartDate.TabIndex = 0
        Me.lblDefaultStartDate.Text = "lblDefaultStartDate :"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.TableLayoutPanel2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(573, 269)
        Me.TabPage2.TabIndex = 3
        Me.TabPage2.Text = "FileExp"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 31.66333!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 68.33667!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 48.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.cmbEncodingMode, 1, 8)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdExploreBatchPath, 2, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.txtBatchPath, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lblBatchPath, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmbBatchPath, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmbCulture, 1, 6)
        Me.TableLayoutPanel2.Controls.Add(Me.lblCulture, 0, 6)
        Me.TableLayoutPanel2.Controls.Add(Me.lblBatchPathLine, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.GSelPathLine, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.lblAppendFile, 0, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.cmbAppenFile, 1, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.lblBatchLine, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.lblEncodingMode, 0, 8)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(12, 14)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 10
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(545, 234)
        Me.TableLayoutPanel2.TabIndex = 10
        '
        'cmbEncodingMode
        '
        Me.cmbEncodingMode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbEncodingMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEncodingMode.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbEncodingMode.FormattingEnabled = True
        Me.cmbEncodingMode.Location = New System.Drawing.Point(160, 192)
        Me.cmbEncodingMode.Name = "cmbEncodingMode"
        Me.cmbEncodingMode.Size = New System.Drawing.Size(333, 24)
        Me.cmbEncodingMode.Sorted = True
        Me.cmbEncodingMode.TabIndex = 18
        '
        'cmdExploreBatchPath
        '
        Me.cmdExploreBatchPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExploreBatchPath.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExploreBatchPath.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExploreBatchPath.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExploreBatchPath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExploreBatchPath.Location = New System.Drawing.Point(511, 32)
        Me.cmdExploreBatchPath.Name = "cmdExploreBatchPath"
        Me.cmdExploreBatchPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExploreBatchPath.Size = New System.Drawing.Size(31, 23)
        Me.cmdExploreBatchPath.TabIndex = 4
        Me.cmdExploreBatchPath.Text = "..."
        Me.cmdExploreBatchPath.UseVisualStyleBackColor = True
        '
        'txtBatchPath
        '
        Me.txtBatchPath.AcceptsReturn = True
        Me.txtBatchPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBatchPath.BackColor = System.Drawing.SystemColors.Window
        Me.txtBatchPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBatchPath.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBatchPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBatchPath.Location = New System.Drawing.Point(160, 32)
        Me.txtBatchPath.MaxLength = 64
        Me.txtBatchPath.Multiline = True
        Me.txtBatchPath.Name = "txtBatchPath"
        Me.txtBatchPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBatchPath.Size = New System.Drawing.Size(333, 24)
        Me.txtBatchPath.TabIndex = 3
        '
        'lblBatchPath
        '
        Me.lblBatchPath.AutoSize = True
        Me.lblBatchPath.BackColor = System.Drawing.SystemColors.Control
        Me.lblBatchPath.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBatchPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblBatchPath.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBatchPath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBatchPath.Location = New System.Drawing.Point(3, 0)
        Me.lblBatchPath.Name = "lblBatchPath"
        Me.lblBatchPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBatchPath.Size = New System.Drawing.Size(151, 29)
        Me.lblBatchPath.TabIndex = 0
        Me.lblBatchPath.Text = "lblBatchPath :"
        Me.lblBatchPath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbBatchPath
        '
        Me.cmbBatchPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbBatchPath.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBatchPath.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbBatchPath.FormattingEnabled = True
        Me.cmbBatchPath.Location = New System.Drawing.Point(160, 3)
        Me.cmbBatchPath.Name = "cmbBatchPath"
        Me.cmbBatchPath.Size = New System.Drawing.Size(333, 24)
        Me.cmbBatchPath.TabIndex = 1
        '
        'cmbCulture
        '
        Me.cmbCulture.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbCulture.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCulture.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCulture.FormattingEnabled = True
        Me.cmbCulture.Location = New System.Drawing.Point(160, 162)
        Me.cmbCulture.Name = "cmbCulture"
        Me.cmbCulture.Size = New System.Drawing.Size(333, 24)
        Me.cmbCulture.Sorted = True
        Me.cmbCulture.TabIndex = 9
        '
        'lblCulture
        '
        Me.lblCulture.AutoSize = True
        Me.lblCulture.BackColor = System.Drawing.SystemColors.Control
        Me.lblCulture.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCulture.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCulture.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCulture.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCulture.Location = New System.Drawing.Point(3, 159)
        Me.lblCulture.Name = "lblCulture"
        Me.lblCulture.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCulture.Size = New System.Drawing.Size(151, 30)
        Me.lblCulture.TabIndex = 8
        Me.lblCulture.Text = "lblCulture :"
        Me.lblCulture.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBatchPathLine
        '
        Me.lblBatchPathLine.AutoSize = True
        Me.lblBatchPathLine.BackColor = System.Drawing.SystemColors.Control
        Me.lblBatchPathLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBatchPathLine.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblBatchPathLine.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBatchPathLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBatchPathLine.Location = New System.Drawing.Point(3, 29)
        Me.lblBatchPathLine.Name = "lblBatchPathLine"
        Me.lblBatchPathLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBatchPathLine.Size = New System.Drawing.Size(151, 30)
        Me.lblBatchPathLine.TabIndex = 2
        Me.lblBatchPathLine.Text = "lblBatchPathLine :"
        Me.lblBatchPathLine.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GSelPathLine
        '
        Me.GSelPathLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GSelPathLine.BackColor = System.Drawing.SystemColors.Window
        Me.GSelPathLine.ButtonCaption = "..."
        Me.GSelPathLine.ButtonEnabled = True
        Me.GSelPathLine.ButtonFont = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GSelPathLine.ButtonPicture = Nothing
        Me.GSelPathLine.ButtonProportion = 10
        Me.GSelPathLine.ButtonVisible = True
        Me.GSelPathLine.Code = ""
        Me.GSelPathLine.CodeField = Nothing
        Me.GSelPathLine.CodeProportion = 15
        Me.GSelPathLine.CodeUpperLower = False
        Me.GSelPathLine.CodeVisible = True
        Me.TableLayoutPanel2.SetColumnSpan(Me.GSelPathLine, 2)
        Me.GSelPathLine.DSN = Nothing
        Me.GSelPathLine.LabelField = Nothing
        Me.GSelPathLine.Location = New System.Drawing.Point(160, 62)
        Me.GSelPathLine.Mask = Nothing
        Me.GSelPathLine.MaxLength = CType(5, Short)
        Me.GSelPathLine.Name = "GSelPathLine"
        Me.GSelPathLine.Size = New System.Drawing.Size(382, 24)
        Me.GSelPathLine.SQL = Nothing
        Me.GSelPathLine.TabIndex = 5
        Me.GSelPathLine.Tabul = False
        '
        'lblAppendFile
        '
        Me.lblAppendFile.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblAppendFile.AutoSize = True
        Me.lblAppendFile.BackColor = System.Drawing.SystemColors.Control
        Me.lblAppendFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAppendFile.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAppendFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAppendFile.Location = New System.Drawing.Point(3, 116)
        Me.lblAppendFile.Name = "lblAppendFile"
        Me.lblAppendFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAppendFile.Size = New System.Drawing.Size(93, 16)
        Me.lblAppendFile.TabIndex = 6
        Me.lblAppendFile.Text = "lblAppendFile :"
        '
        'cmbAppenFile
        '
        Me.cmbAppenFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbAppenFile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAppenFile.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAppenFile.FormattingEnabled = True
        Me.cmbAppenFile.Location = New System.Drawing.Point(160, 112)
        Me.cmbAppenFile.Name = "cmbAppenFile"
        Me.cmbAppenFile.Size = New System.Drawing.Size(333, 24)
        Me.cmbAppenFile.TabIndex = 7
        '
        'lblBatchLine
        '
        Me.lblBatchLine.AutoSize = True
        Me.lblBatchLine.BackColor = System.Drawing.SystemColors.Control
        Me.lblBatchLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBatchLine.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblBatchLine.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBatchLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBatchLine.Location = New System.Drawing.Point(3, 59)
        Me.lblBatchLine.Name = "lblBatchLine"
        Me.lblBatchLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBatchLine.Size = New System.Drawing.Size(151, 30)
        Me.lblBatchLine.TabIndex = 17
        Me.lblBatchLine.Text = "lblBatchLine :"
        Me.lblBatchLine.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEncodingMode
        '
        Me.lblEncodingMode.AutoSize = True
        Me.lblEncodingMode.BackColor = System.Drawing.SystemColors.Control
        Me.lblEncodingMode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEncodingMode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblEncodingMode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEncodingMode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEncodingMode.Location = New System.Drawing.Point(3, 189)
        Me.lblEncodingMode.Name = "lblEncodingMode"
        Me.lblEncodingMode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEncodingMode.Size = New System.Drawing.Size(151, 30)
        Me.lblEncodingMode.TabIndex = 8
        Me.lblEncodingMode.Text = "lblEncodingMode :"
        Me.lblEncodingMode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.TableLayoutPanel1)
        Me.TabPage3.Controls.Add(Me.GcmbTraceLevel)
        Me.TabPage3.Controls.Add(Me.cmdClear)
        Me.TabPage3.Controls.Add(Me.cmdExploreArchive)
        Me.TabPage3.Controls.Add(Me.cmdView)
        Me.TabPage3.Controls.Add(Me.txtArchivePath)
        Me.TabPage3.Controls.Add(Me.lblTraceLevel)
        Me.TabPage3.Controls.Add(Me.lblArchivePath)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(573, 269)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Archive"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lstHistory, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lstFiles, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblHistory, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblFiles, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(18, 79)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(422, 180)
        Me.TableLayoutPanel1.TabIndex = 51
        '
        'lstHistory
        '
        Me.lstHistory.BackColor = System.Drawing.SystemColors.Window
        Me.lstHistory.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstHistory.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstHistory.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstHistory.IntegralHeight = False
        Me.lstHistory.ItemHeight = 16
        Me.lstHistory.Location = New System.Drawing.Point(3, 23)
        Me.lstHistory.Name = "lstHistory"
        Me.lstHistory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstHistory.Size = New System.Drawing.Size(205, 154)
        Me.lstHistory.TabIndex = 35
        '
        'lstFiles
        '
        Me.lstFiles.BackColor = System.Drawing.SystemColors.Window
        Me.lstFiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstFiles.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstFiles.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstFiles.IntegralHeight = False
        Me.lstFiles.ItemHeight = 16
        Me.lstFiles.Location = New System.Drawing.Point(214, 23)
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstFiles.Size = New System.Drawing.Size(205, 154)
        Me.lstFiles.TabIndex = 37
        '
        'lblHistory
        '
        Me.lblHistory.AutoSize = True
        Me.lblHistory.BackColor = System.Drawing.SystemColors.Control
        Me.lblHistory.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHistory.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHistory.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblHistory.Location = New System.Drawing.Point(3, 0)
        Me.lblHistory.Name = "lblHistory"
        Me.lblHistory.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHistory.Size = New System.Drawing.Size(60, 16)
        Me.lblHistory.TabIndex = 34
        Me.lblHistory.Text = "lblHistory"
        '
        'lblFiles
        '
        Me.lblFiles.AutoSize = True
        Me.lblFiles.BackColor = System.Drawing.SystemColors.Control
        Me.lblFiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFiles.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFiles.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFiles.Location = New System.Drawing.Point(214, 0)
        Me.lblFiles.Name = "lblFiles"
        Me.lblFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFiles.Size = New System.Drawing.Size(47, 16)
        Me.lblFiles.TabIndex = 36
        Me.lblFiles.Text = "lblFiles"
        '
        'GcmbTraceLevel
        '
        Me.GcmbTraceLevel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcmbTraceLevel.BoundText = ""
        Me.GcmbTraceLevel.DatabaseName = Nothing
        Me.GcmbTraceLevel.Domain = "0"
        Me.GcmbTraceLevel.EmptyAllowed = False
        Me.GcmbTraceLevel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GcmbTraceLevel.FontSize = 10
        Me.GcmbTraceLevel.GEnabled = True
        Me.GcmbTraceLevel.Language = Nothing
        Me.GcmbTraceLevel.Location = New System.Drawing.Point(119, 44)
        Me.GcmbTraceLevel.Name = "GcmbTraceLevel"
        Me.GcmbTraceLevel.Size = New System.Drawing.Size(395, 24)
        Me.GcmbTraceLevel.TabIndex = 50
        '
        'cmdClear
        '
        Me.cmdClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClear.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClear.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClear.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClear.Location = New System.Drawing.Point(464, 135)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClear.Size = New System.Drawing.Size(89, 27)
        Me.cmdClear.TabIndex = 39
        Me.cmdClear.Text = "cmdClear"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'cmdExploreArchive
        '
        Me.cmdExploreArchive.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExploreArchive.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExploreArchive.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExploreArchive.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExploreArchive.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExploreArchive.Location = New System.Drawing.Point(519, 13)
        Me.cmdExploreArchive.Name = "cmdExploreArchive"
        Me.cmdExploreArchive.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExploreArchive.Size = New System.Drawing.Size(34, 24)
        Me.cmdExploreArchive.TabIndex = 32
        Me.cmdExploreArchive.Text = "..."
        Me.cmdExploreArchive.UseVisualStyleBackColor = True
        '
        'cmdView
        '
        Me.cmdView.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdView.BackColor = System.Drawing.SystemColors.Control
        Me.cmdView.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdView.Enabled = False
        Me.cmdView.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdView.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdView.Location = New System.Drawing.Point(464, 102)
        Me.cmdView.Name = "cmdView"
        Me.cmdView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdView.Size = New System.Drawing.Size(89, 27)
        Me.cmdView.TabIndex = 38
        Me.cmdView.Text = "cmdView"
        Me.cmdView.UseVisualStyleBackColor = True
        '
        'txtArchivePath
        '
        Me.txtArchivePath.AcceptsReturn = True
        Me.txtArchivePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtArchivePath.BackColor = System.Drawing.Color.White
        Me.txtArchivePath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtArchivePath.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtArchivePath.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.txtArchivePath.Location = New System.Drawing.Point(119, 13)
        Me.txtArchivePath.MaxLength = 64
        Me.txtArchivePath.Multiline = True
        Me.txtArchivePath.Name = "txtArchivePath"
        Me.txtArchivePath.ReadOnly = True
        Me.txtArchivePath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtArchivePath.Size = New System.Drawing.Size(395, 25)
        Me.txtArchivePath.TabIndex = 31
        '
        'lblTraceLevel
        '
        Me.lblTraceLevel.AutoSize = True
        Me.lblTraceLevel.BackColor = System.Drawing.SystemColors.Control
        Me.lblTraceLevel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTraceLevel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTraceLevel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTraceLevel.Location = New System.Drawing.Point(15, 44)
        Me.lblTraceLevel.Name = "lblTraceLevel"
        Me.lblTraceLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTraceLevel.Size = New System.Drawing.Size(92, 16)
        Me.lblTraceLevel.TabIndex = 30
        Me.lblTraceLevel.Text = "lblTraceLevel :"
        '
        'lblArchivePath
        '
        Me.lblArchivePath.AutoSize = True
        Me.lblArchivePath.BackColor = System.Drawing.SystemColors.Control
        Me.lblArchivePath.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblArchivePath.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblArchivePath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblArchivePath.Location = New System.Drawing.Point(15, 17)
        Me.lblArchivePath.Name = "lblArchivePath"
        Me.lblArchivePath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblArchivePath.Size = New System.Drawing.Size(97, 16)
        Me.lblArchivePath.TabIndex = 30
        Me.lblArchivePath.Text = "lblArchivePath :"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(485, 374)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(101, 27)
        Me.cmdCancel.TabIndex = 16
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
        Me.cmdOK.Location = New System.Drawing.Point(271, 374)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(101, 27)
        Me.cmdOK.TabIndex = 14
        Me.cmdOK.Text = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frmBatch
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(598, 411)
        Me.Controls.Add(Me.cmdRun)
        Me.Controls.Add(Me.fraIdentification)
        Me.Controls.Add(Me.SSTab)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBatch"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmBatch"
        Me.fraIdentification.ResumeLayout(False)
        Me.fraIdentification.PerformLayout()
        CType(Me.picExe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SSTab.ResumeLayout(False)
        Me.TabPage0.ResumeLayout(False)
        CType(Me.List, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.fraDefaultRunnigDates.ResumeLayout(False)
        Me.fraDefaultRunnigDates.PerformLayout()
        CType(Me.updDefaultEndDateOffset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.updDefaultStartDateOffset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GcmbDefaultStartDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GcmbDefaultEndDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        CType(Me.GSelPathLine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.GcmbTraceLevel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class

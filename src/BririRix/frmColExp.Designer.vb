<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmColExp
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub

	'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents txtFormatCol As System.Windows.Forms.TextBox
    Public WithEvents txtComment As System.Windows.Forms.TextBox
    Public WithEvents chkBalancingGroup As System.Windows.Forms.CheckBox
    Public WithEvents chkAllowZero As System.Windows.Forms.CheckBox
    Public WithEvents chkAllowEmpty As System.Windows.Forms.CheckBox
    Public WithEvents txtRefInfo As System.Windows.Forms.TextBox
    Public WithEvents cmdSelectRefInfo As System.Windows.Forms.Button
    Public WithEvents chkVisible As System.Windows.Forms.CheckBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents GcmbOperation As GXECombo.GECombo
    Public WithEvents GnumSizeMax As GXNumeric.GNumeric
    Public WithEvents GcmbSort As GXECombo.GECombo
    Public WithEvents GcmbLateFunction As GXECombo.GECombo
    Public WithEvents GcmbEarlyFunction As GXECombo.GECombo
    Public WithEvents GSelNumCounter As GXSelector.GSelector
    Public WithEvents GSelTranslation As GXSelector.GSelector
    Public WithEvents GnumSizeMin As GXNumeric.GNumeric
    Public WithEvents lblValue As System.Windows.Forms.Label
    Public WithEvents lblNumCounter As System.Windows.Forms.Label
    Public WithEvents lblComment As System.Windows.Forms.Label
    Public WithEvents lblSort As System.Windows.Forms.Label
    Public WithEvents lblOperation As System.Windows.Forms.Label
    Public WithEvents lblSizeMin As System.Windows.Forms.Label
    Public WithEvents lblSizeMax As System.Windows.Forms.Label
    Public WithEvents lblFormat As System.Windows.Forms.Label
    Public WithEvents lblTranslation As System.Windows.Forms.Label
    Friend WithEvents mskValue As System.Windows.Forms.TextBox
    Friend WithEvents FlowLayoutPanelOperation As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents FlowLayoutPanel2 As System.Windows.Forms.FlowLayoutPanel
    Public WithEvents lblRefInfo As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmColExp))
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.txtFormatCol = New System.Windows.Forms.TextBox
    Me.txtComment = New System.Windows.Forms.TextBox
    Me.chkBalancingGroup = New System.Windows.Forms.CheckBox
    Me.chkAllowZero = New System.Windows.Forms.CheckBox
    Me.chkAllowEmpty = New System.Windows.Forms.CheckBox
    Me.txtRefInfo = New System.Windows.Forms.TextBox
    Me.cmdSelectRefInfo = New System.Windows.Forms.Button
    Me.chkVisible = New System.Windows.Forms.CheckBox
    Me.cmdOK = New System.Windows.Forms.Button
    Me.cmdCancel = New System.Windows.Forms.Button
    Me.GcmbOperation = New GXECombo.GECombo
    Me.GnumSizeMax = New GXNumeric.GNumeric
    Me.GcmbSort = New GXECombo.GECombo
    Me.GcmbLateFunction = New GXECombo.GECombo
    Me.GcmbEarlyFunction = New GXECombo.GECombo
    Me.GSelNumCounter = New GXSelector.GSelector
    Me.GSelTranslation = New GXSelector.GSelector
    Me.GnumSizeMin = New GXNumeric.GNumeric
    Me.lblValue = New System.Windows.Forms.Label
    Me.lblNumCounter = New System.Windows.Forms.Label
    Me.lblComment = New System.Windows.Forms.Label
    Me.lblSort = New System.Windows.Forms.Label
    Me.lblOperation = New System.Windows.Forms.Label
    Me.lblSizeMin = New System.Windows.Forms.Label
    Me.lblSizeMax = New System.Windows.Forms.Label
    Me.lblFormat = New System.Windows.Forms.Label
    Me.lblTranslation = New System.Windows.Forms.Label
    Me.lblRefInfo = New System.Windows.Forms.Label
    Me.mskValue = New System.Windows.Forms.TextBox
    Me.FlowLayoutPanelOperation = New System.Windows.Forms.FlowLayoutPanel
    Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
    Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel
    Me.Panel3 = New System.Windows.Forms.Panel
    Me.Panel1 = New System.Windows.Forms.Panel
    Me.Panel2 = New System.Windows.Forms.Panel
    CType(Me.GcmbOperation, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.GnumSizeMax, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.GcmbSort, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.GcmbLateFunction, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.GcmbEarlyFunction, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.GSelNumCounter, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.GSelTranslation, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.GnumSizeMin, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.FlowLayoutPanelOperation.SuspendLayout()
    Me.TableLayoutPanel1.SuspendLayout()
    Me.FlowLayoutPanel2.SuspendLayout()
    Me.Panel3.SuspendLayout()
    Me.Panel1.SuspendLayout()
    Me.Panel2.SuspendLayout()
    Me.SuspendLayout()
    '
    'txtFormatCol
    '
    Me.txtFormatCol.AcceptsReturn = True
    Me.txtFormatCol.BackColor = System.Drawing.SystemColors.Window
    Me.txtFormatCol.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtFormatCol.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtFormatCol.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtFormatCol.Location = New System.Drawing.Point(119, 237)
    Me.txtFormatCol.MaxLength = 0
    Me.txtFormatCol.Name = "txtFormatCol"
    Me.txtFormatCol.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtFormatCol.Size = New System.Drawing.Size(374, 22)
    Me.txtFormatCol.TabIndex = 15
    '
    'txtComment
    '
    Me.txtComment.AcceptsReturn = True
    Me.txtComment.BackColor = System.Drawing.SystemColors.Window
    Me.txtComment.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtComment.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtComment.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtComment.Location = New System.Drawing.Point(119, 296)
    Me.txtComment.MaxLength = 255
    Me.txtComment.Name = "txtComment"
    Me.txtComment.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtComment.Size = New System.Drawing.Size(374, 22)
    Me.txtComment.TabIndex = 19
    '
    'chkBalancingGroup
    '
    Me.chkBalancingGroup.AutoSize = True
    Me.chkBalancingGroup.BackColor = System.Drawing.SystemColors.Control
    Me.chkBalancingGroup.Cursor = System.Windows.Forms.Cursors.Default
    Me.chkBalancingGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkBalancingGroup.ForeColor = System.Drawing.SystemColors.ControlText
    Me.chkBalancingGroup.Location = New System.Drawing.Point(215, 3)
    Me.chkBalancingGroup.Name = "chkBalancingGroup"
    Me.chkBalancingGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.chkBalancingGroup.Size = New System.Drawing.Size(134, 20)
    Me.chkBalancingGroup.TabIndex = 1
    Me.chkBalancingGroup.Text = "chkBalancingGroup"
    Me.chkBalancingGroup.UseVisualStyleBackColor = False
    '
    'chkAllowZero
    '
    Me.chkAllowZero.AutoSize = True
    Me.chkAllowZero.BackColor = System.Drawing.SystemColors.Control
    Me.chkAllowZero.Cursor = System.Windows.Forms.Cursors.Default
    Me.chkAllowZero.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkAllowZero.ForeColor = System.Drawing.SystemColors.ControlText
    Me.chkAllowZero.Location = New System.Drawing.Point(215, 27)
    Me.chkAllowZero.Name = "chkAllowZero"
    Me.chkAllowZero.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.chkAllowZero.Size = New System.Drawing.Size(103, 20)
    Me.chkAllowZero.TabIndex = 3
    Me.chkAllowZero.Text = "chkAllowZero"
    Me.chkAllowZero.UseVisualStyleBackColor = False
    '
    'chkAllowEmpty
    '
    Me.chkAllowEmpty.AutoSize = True
    Me.chkAllowEmpty.BackColor = System.Drawing.SystemColors.Control
    Me.chkAllowEmpty.Cursor = System.Windows.Forms.Cursors.Default
    Me.chkAllowEmpty.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkAllowEmpty.ForeColor = System.Drawing.SystemColors.ControlText
    Me.chkAllowEmpty.Location = New System.Drawing.Point(3, 27)
    Me.chkAllowEmpty.Name = "chkAllowEmpty"
    Me.chkAllowEmpty.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.chkAllowEmpty.Size = New System.Drawing.Size(112, 20)
    Me.chkAllowEmpty.TabIndex = 2
    Me.chkAllowEmpty.Text = "chkAllowEmpty"
    Me.chkAllowEmpty.UseVisualStyleBackColor = False
    '
    'txtRefInfo
    '
    Me.txtRefInfo.AcceptsReturn = True
    Me.txtRefInfo.BackColor = System.Drawing.SystemColors.Window
    Me.txtRefInfo.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtRefInfo.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtRefInfo.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtRefInfo.Location = New System.Drawing.Point(0, 0)
    Me.txtRefInfo.MaxLength = 0
    Me.txtRefInfo.Name = "txtRefInfo"
    Me.txtRefInfo.ReadOnly = True
    Me.txtRefInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtRefInfo.Size = New System.Drawing.Size(375, 22)
    Me.txtRefInfo.TabIndex = 0
    '
    'cmdSelectRefInfo
    '
    Me.cmdSelectRefInfo.BackColor = System.Drawing.SystemColors.Control
    Me.cmdSelectRefInfo.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdSelectRefInfo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdSelectRefInfo.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdSelectRefInfo.Location = New System.Drawing.Point(378, 0)
    Me.cmdSelectRefInfo.Name = "cmdSelectRefInfo"
    Me.cmdSelectRefInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdSelectRefInfo.Size = New System.Drawing.Size(32, 22)
    Me.cmdSelectRefInfo.TabIndex = 1
    Me.cmdSelectRefInfo.Text = "..."
    Me.cmdSelectRefInfo.UseVisualStyleBackColor = True
    '
    'chkVisible
    '
    Me.chkVisible.AutoSize = True
    Me.chkVisible.BackColor = System.Drawing.SystemColors.Control
    Me.chkVisible.Cursor = System.Windows.Forms.Cursors.Default
    Me.chkVisible.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkVisible.ForeColor = System.Drawing.SystemColors.ControlText
    Me.chkVisible.Location = New System.Drawing.Point(3, 3)
    Me.chkVisible.Name = "chkVisible"
    Me.chkVisible.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.chkVisible.Size = New System.Drawing.Size(83, 20)
    Me.chkVisible.TabIndex = 0
    Me.chkVisible.Text = "chkVisible"
    Me.chkVisible.UseVisualStyleBackColor = False
    '
    'cmdOK
    '
    Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
    Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdOK.Location = New System.Drawing.Point(199, 13)
    Me.cmdOK.Name = "cmdOK"
    Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdOK.Size = New System.Drawing.Size(101, 27)
    Me.cmdOK.TabIndex = 1
    Me.cmdOK.Text = "cmdOK"
    Me.cmdOK.UseVisualStyleBackColor = True
    '
    'cmdCancel
    '
    Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
    Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdCancel.Location = New System.Drawing.Point(306, 13)
    Me.cmdCancel.Name = "cmdCancel"
    Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdCancel.Size = New System.Drawing.Size(101, 27)
    Me.cmdCancel.TabIndex = 0
    Me.cmdCancel.Text = "cmdCancel"
    Me.cmdCancel.UseVisualStyleBackColor = True
    '
    'GcmbOperation
    '
    Me.GcmbOperation.BoundText = ""
    Me.GcmbOperation.DatabaseName = Nothing
    Me.GcmbOperation.Domain = "0"
    Me.GcmbOperation.EmptyAllowed = True
    Me.GcmbOperation.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GcmbOperation.FontSize = 10
    Me.GcmbOperation.GEnabled = True
    Me.GcmbOperation.Language = Nothing
    Me.GcmbOperation.Location = New System.Drawing.Point(169, 3)
    Me.GcmbOperation.Name = "GcmbOperation"
    Me.GcmbOperation.Size = New System.Drawing.Size(160, 26)
    Me.GcmbOperation.TabIndex = 1
    '
    'GnumSizeMax
    '
    Me.GnumSizeMax.BackColor = System.Drawing.SystemColors.Window
    Me.GnumSizeMax.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GnumSizeMax.FontSize = CType(10, Short)
    Me.GnumSizeMax.GAllowEmpty = True
    Me.GnumSizeMax.GEnabled = True
    Me.GnumSizeMax.Location = New System.Drawing.Point(306, 0)
    Me.GnumSizeMax.Name = "GnumSizeMax"
    Me.GnumSizeMax.Negative = False
    Me.GnumSizeMax.Size = New System.Drawing.Size(67, 23)
    Me.GnumSizeMax.TabIndex = 2
    Me.GnumSizeMax.ViewFormat = ""
    '
    'GcmbSort
    '
    Me.GcmbSort.BoundText = ""
    Me.GcmbSort.DatabaseName = Nothing
    Me.GcmbSort.Domain = "0"
    Me.GcmbSort.EmptyAllowed = True
    Me.GcmbSort.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GcmbSort.FontSize = 10
    Me.GcmbSort.GEnabled = True
    Me.GcmbSort.Language = Nothing
    Me.GcmbSort.Location = New System.Drawing.Point(119, 63)
    Me.GcmbSort.Name = "GcmbSort"
    Me.GcmbSort.Size = New System.Drawing.Size(160, 26)
    Me.GcmbSort.TabIndex = 6
    '
    'GcmbLateFunction
    '
    Me.GcmbLateFunction.BoundText = ""
    Me.GcmbLateFunction.DatabaseName = Nothing
    Me.GcmbLateFunction.Domain = "0"
    Me.GcmbLateFunction.EmptyAllowed = True
    Me.GcmbLateFunction.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GcmbLateFunction.FontSize = 10
    Me.GcmbLateFunction.GEnabled = True
    Me.GcmbLateFunction.Language = Nothing
    Me.GcmbLateFunction.Location = New System.Drawing.Point(3, 3)
    Me.GcmbLateFunction.Name = "GcmbLateFunction"
    Me.GcmbLateFunction.Size = New System.Drawing.Size(160, 26)
    Me.GcmbLateFunction.TabIndex = 0
    '
    'GcmbEarlyFunction
    '
    Me.GcmbEarlyFunction.BoundText = ""
    Me.GcmbEarlyFunction.DatabaseName = Nothing
    Me.GcmbEarlyFunction.Domain = "0"
    Me.GcmbEarlyFunction.EmptyAllowed = True
    Me.GcmbEarlyFunction.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GcmbEarlyFunction.FontSize = 10
    Me.GcmbEarlyFunction.GEnabled = True
    Me.GcmbEarlyFunction.Language = Nothing
    Me.GcmbEarlyFunction.Location = New System.Drawing.Point(335, 3)
    Me.GcmbEarlyFunction.Name = "GcmbEarlyFunction"
    Me.GcmbEarlyFunction.Size = New System.Drawing.Size(40, 24)
    Me.GcmbEarlyFunction.TabIndex = 2
    '
    'GSelNumCounter
    '
    Me.GSelNumCounter.BackColor = System.Drawing.SystemColors.Window
    Me.GSelNumCounter.ButtonCaption = "..."
    Me.GSelNumCounter.ButtonEnabled = True
    Me.GSelNumCounter.ButtonFont = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GSelNumCounter.ButtonPicture = Nothing
    Me.GSelNumCounter.ButtonProportion = 8
    Me.GSelNumCounter.ButtonVisible = True
    Me.GSelNumCounter.Code = ""
    Me.GSelNumCounter.CodeField = Nothing
    Me.GSelNumCounter.CodeProportion = 16
    Me.GSelNumCounter.CodeUpperLower = False
    Me.GSelNumCounter.CodeVisible = True
    Me.GSelNumCounter.DSN = Nothing
    Me.GSelNumCounter.LabelField = Nothing
    Me.GSelNumCounter.Location = New System.Drawing.Point(119, 181)
    Me.GSelNumCounter.Mask = Nothing
    Me.GSelNumCounter.MaxLength = CType(5, Short)
    Me.GSelNumCounter.Name = "GSelNumCounter"
    Me.GSelNumCounter.Size = New System.Drawing.Size(410, 22)
    Me.GSelNumCounter.SQL = Nothing
    Me.GSelNumCounter.TabIndex = 11
    Me.GSelNumCounter.Tabul = False
    '
    'GSelTranslation
    '
    Me.GSelTranslation.BackColor = System.Drawing.SystemColors.Window
    Me.GSelTranslation.ButtonCaption = "..."
    Me.GSelTranslation.ButtonEnabled = True
    Me.GSelTranslation.ButtonFont = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GSelTranslation.ButtonPicture = Nothing
    Me.GSelTranslation.ButtonProportion = 8
    Me.GSelTranslation.ButtonVisible = True
    Me.GSelTranslation.Code = ""
    Me.GSelTranslation.CodeField = Nothing
    Me.GSelTranslation.CodeProportion = 16
    Me.GSelTranslation.CodeUpperLower = False
    Me.GSelTranslation.CodeVisible = True
    Me.GSelTranslation.DSN = Nothing
    Me.GSelTranslation.LabelField = Nothing
    Me.GSelTranslation.Location = New System.Drawing.Point(119, 153)
    Me.GSelTranslation.Mask = Nothing
    Me.GSelTranslation.MaxLength = CType(5, Short)
    Me.GSelTranslation.Name = "GSelTranslation"
    Me.GSelTranslation.Size = New System.Drawing.Size(410, 22)
    Me.GSelTranslation.SQL = Nothing
    Me.GSelTranslation.TabIndex = 9
    Me.GSelTranslation.Tabul = False
    '
    'GnumSizeMin
    '
    Me.GnumSizeMin.BackColor = System.Drawing.SystemColors.Window
    Me.GnumSizeMin.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GnumSizeMin.FontSize = CType(10, Short)
    Me.GnumSizeMin.GAllowEmpty = True
    Me.GnumSizeMin.GEnabled = True
    Me.GnumSizeMin.Location = New System.Drawing.Point(1, 0)
    Me.GnumSizeMin.Name = "GnumSizeMin"
    Me.GnumSizeMin.Negative = False
    Me.GnumSizeMin.Size = New System.Drawing.Size(67, 23)
    Me.GnumSizeMin.TabIndex = 0
    Me.GnumSizeMin.ViewFormat = ""
    '
    'lblValue
    '
    Me.lblValue.BackColor = System.Drawing.SystemColors.Control
    Me.lblValue.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblValue.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lblValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblValue.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblValue.Location = New System.Drawing.Point(3, 206)
    Me.lblValue.Name = "lblValue"
    Me.lblValue.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblValue.Size = New System.Drawing.Size(110, 28)
    Me.lblValue.TabIndex = 12
    Me.lblValue.Text = "lblValue"
    Me.lblValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblNumCounter
    '
    Me.lblNumCounter.BackColor = System.Drawing.SystemColors.Control
    Me.lblNumCounter.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblNumCounter.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lblNumCounter.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblNumCounter.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblNumCounter.Location = New System.Drawing.Point(3, 178)
    Me.lblNumCounter.Name = "lblNumCounter"
    Me.lblNumCounter.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblNumCounter.Size = New System.Drawing.Size(110, 28)
    Me.lblNumCounter.TabIndex = 10
    Me.lblNumCounter.Text = "lblNumCounter"
    Me.lblNumCounter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblComment
    '
    Me.lblComment.BackColor = System.Drawing.SystemColors.Control
    Me.lblComment.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblComment.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lblComment.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblComment.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblComment.Location = New System.Drawing.Point(3, 293)
    Me.lblComment.Name = "lblComment"
    Me.lblComment.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblComment.Size = New System.Drawing.Size(110, 30)
    Me.lblComment.TabIndex = 18
    Me.lblComment.Text = "lblComment"
    Me.lblComment.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblSort
    '
    Me.lblSort.BackColor = System.Drawing.SystemColors.Control
    Me.lblSort.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblSort.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lblSort.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSort.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblSort.Location = New System.Drawing.Point(3, 60)
    Me.lblSort.Name = "lblSort"
    Me.lblSort.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblSort.Size = New System.Drawing.Size(110, 32)
    Me.lblSort.TabIndex = 5
    Me.lblSort.Text = "lblSort"
    Me.lblSort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblOperation
    '
    Me.lblOperation.BackColor = System.Drawing.SystemColors.Control
    Me.lblOperation.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblOperation.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lblOperation.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblOperation.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblOperation.Location = New System.Drawing.Point(3, 28)
    Me.lblOperation.Name = "lblOperation"
    Me.lblOperation.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblOperation.Size = New System.Drawing.Size(110, 32)
    Me.lblOperation.TabIndex = 3
    Me.lblOperation.Text = "lblOperation"
    Me.lblOperation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblSizeMin
    '
    Me.lblSizeMin.BackColor = System.Drawing.SystemColors.Control
    Me.lblSizeMin.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblSizeMin.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lblSizeMin.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSizeMin.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblSizeMin.Location = New System.Drawing.Point(3, 262)
    Me.lblSizeMin.Name = "lblSizeMin"
    Me.lblSizeMin.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblSizeMin.Size = New System.Drawing.Size(110, 31)
    Me.lblSizeMin.TabIndex = 16
    Me.lblSizeMin.Text = "lblSizeMin"
    Me.lblSizeMin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblSizeMax
    '
    Me.lblSizeMax.BackColor = System.Drawing.SystemColors.Control
    Me.lblSizeMax.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblSizeMax.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSizeMax.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblSizeMax.Location = New System.Drawing.Point(212, 1)
    Me.lblSizeMax.Name = "lblSizeMax"
    Me.lblSizeMax.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblSizeMax.Size = New System.Drawing.Size(86, 22)
    Me.lblSizeMax.TabIndex = 1
    Me.lblSizeMax.Text = "lblSizeMax"
    Me.lblSizeMax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblFormat
    '
    Me.lblFormat.BackColor = System.Drawing.SystemColors.Control
    Me.lblFormat.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblFormat.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lblFormat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblFormat.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblFormat.Location = New System.Drawing.Point(3, 234)
    Me.lblFormat.Name = "lblFormat"
    Me.lblFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblFormat.Size = New System.Drawing.Size(110, 28)
    Me.lblFormat.TabIndex = 14
    Me.lblFormat.Text = "lblFormat"
    Me.lblFormat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblTranslation
    '
    Me.lblTranslation.BackColor = System.Drawing.SystemColors.Control
    Me.lblTranslation.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblTranslation.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lblTranslation.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblTranslation.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblTranslation.Location = New System.Drawing.Point(3, 150)
    Me.lblTranslation.Name = "lblTranslation"
    Me.lblTranslation.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblTranslation.Size = New System.Drawing.Size(110, 28)
    Me.lblTranslation.TabIndex = 8
    Me.lblTranslation.Text = "lblTranslation"
    Me.lblTranslation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lblRefInfo
    '
    Me.lblRefInfo.BackColor = System.Drawing.SystemColors.Control
    Me.lblRefInfo.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblRefInfo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblRefInfo.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblRefInfo.Location = New System.Drawing.Point(3, 0)
    Me.lblRefInfo.Name = "lblRefInfo"
    Me.lblRefInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblRefInfo.Size = New System.Drawing.Size(110, 22)
    Me.lblRefInfo.TabIndex = 1
    Me.lblRefInfo.Text = "lblRefInfo"
    Me.lblRefInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'mskValue
    '
    Me.mskValue.Font = New System.Drawing.Font("Courier New", 9.75!)
    Me.mskValue.Location = New System.Drawing.Point(119, 209)
    Me.mskValue.Name = "mskValue"
    Me.mskValue.Size = New System.Drawing.Size(375, 22)
    Me.mskValue.TabIndex = 13
    '
    'FlowLayoutPanelOperation
    '
    Me.FlowLayoutPanelOperation.Controls.Add(Me.GcmbLateFunction)
    Me.FlowLayoutPanelOperation.Controls.Add(Me.GcmbOperation)
    Me.FlowLayoutPanelOperation.Controls.Add(Me.GcmbEarlyFunction)
    Me.FlowLayoutPanelOperation.Location = New System.Drawing.Point(116, 28)
    Me.FlowLayoutPanelOperation.Margin = New System.Windows.Forms.Padding(0)
    Me.FlowLayoutPanelOperation.Name = "FlowLayoutPanelOperation"
    Me.FlowLayoutPanelOperation.Size = New System.Drawing.Size(379, 32)
    Me.FlowLayoutPanelOperation.TabIndex = 4
    '
    'TableLayoutPanel1
    '
    Me.TableLayoutPanel1.AutoSize = True
    Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.TableLayoutPanel1.ColumnCount = 2
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 443.0!))
    Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel2, 1, 10)
    Me.TableLayoutPanel1.Controls.Add(Me.Panel3, 1, 3)
    Me.TableLayoutPanel1.Controls.Add(Me.txtComment, 1, 9)
    Me.TableLayoutPanel1.Controls.Add(Me.lblComment, 0, 9)
    Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 1, 8)
    Me.TableLayoutPanel1.Controls.Add(Me.txtFormatCol, 1, 7)
    Me.TableLayoutPanel1.Controls.Add(Me.lblValue, 0, 6)
    Me.TableLayoutPanel1.Controls.Add(Me.mskValue, 1, 6)
    Me.TableLayoutPanel1.Controls.Add(Me.lblNumCounter, 0, 5)
    Me.TableLayoutPanel1.Controls.Add(Me.GSelNumCounter, 1, 5)
    Me.TableLayoutPanel1.Controls.Add(Me.lblOperation, 0, 1)
    Me.TableLayoutPanel1.Controls.Add(Me.GcmbSort, 1, 2)
    Me.TableLayoutPanel1.Controls.Add(Me.GSelTranslation, 1, 4)
    Me.TableLayoutPanel1.Controls.Add(Me.lblTranslation, 0, 4)
    Me.TableLayoutPanel1.Controls.Add(Me.lblSort, 0, 2)
    Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanelOperation, 1, 1)
    Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 1, 0)
    Me.TableLayoutPanel1.Controls.Add(Me.lblSizeMin, 0, 8)
    Me.TableLayoutPanel1.Controls.Add(Me.lblRefInfo, 0, 0)
    Me.TableLayoutPanel1.Controls.Add(Me.lblFormat, 0, 7)
    Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel1.Location = New System.Drawing.Point(8, 8)
    Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
    Me.TableLayoutPanel1.RowCount = 11
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
    Me.TableLayoutPanel1.Size = New System.Drawing.Size(559, 375)
    Me.TableLayoutPanel1.TabIndex = 0
    '
    'FlowLayoutPanel2
    '
    Me.FlowLayoutPanel2.Controls.Add(Me.cmdCancel)
    Me.FlowLayoutPanel2.Controls.Add(Me.cmdOK)
    Me.FlowLayoutPanel2.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
    Me.FlowLayoutPanel2.Location = New System.Drawing.Point(119, 326)
    Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
    Me.FlowLayoutPanel2.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
    Me.FlowLayoutPanel2.Size = New System.Drawing.Size(410, 42)
    Me.FlowLayoutPanel2.TabIndex = 0
    '
    'Panel3
    '
    Me.Panel3.Controls.Add(Me.chkVisible)
    Me.Panel3.Controls.Add(Me.chkAllowEmpty)
    Me.Panel3.Controls.Add(Me.chkBalancingGroup)
    Me.Panel3.Controls.Add(Me.chkAllowZero)
    Me.Panel3.Location = New System.Drawing.Point(119, 95)
    Me.Panel3.Name = "Panel3"
    Me.Panel3.Size = New System.Drawing.Size(410, 52)
    Me.Panel3.TabIndex = 7
    '
    'Panel1
    '
    Me.Panel1.Controls.Add(Me.GnumSizeMin)
    Me.Panel1.Controls.Add(Me.lblSizeMax)
    Me.Panel1.Controls.Add(Me.GnumSizeMax)
    Me.Panel1.Location = New System.Drawing.Point(119, 265)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(388, 25)
    Me.Panel1.TabIndex = 17
    '
    'Panel2
    '
    Me.Panel2.Controls.Add(Me.txtRefInfo)
    Me.Panel2.Controls.Add(Me.cmdSelectRefInfo)
    Me.Panel2.Location = New System.Drawing.Point(119, 3)
    Me.Panel2.Name = "Panel2"
    Me.Panel2.Size = New System.Drawing.Size(410, 22)
    Me.Panel2.TabIndex = 2
    '
    'frmColExp
    '
    Me.AutoSize = True
    Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
    Me.BackColor = System.Drawing.SystemColors.Control
    Me.CancelButton = Me.cmdCancel
    Me.ClientSize = New System.Drawing.Size(575, 391)
    Me.Controls.Add(Me.TableLayoutPanel1)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Location = New System.Drawing.Point(3, 23)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmColExp"
    Me.Padding = New System.Windows.Forms.Padding(8)
    Me.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.ShowInTaskbar = False
    Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "frmColExp"
    CType(Me.GcmbOperation, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.GnumSizeMax, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.GcmbSort, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.GcmbLateFunction, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.GcmbEarlyFunction, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.GSelNumCounter, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.GSelTranslation, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.GnumSizeMin, System.ComponentModel.ISupportInitialize).EndInit()
    Me.FlowLayoutPanelOperation.ResumeLayout(False)
    Me.TableLayoutPanel1.ResumeLayout(False)
    Me.TableLayoutPanel1.PerformLayout()
    Me.FlowLayoutPanel2.ResumeLayout(False)
    Me.Panel3.ResumeLayout(False)
    Me.Panel3.PerformLayout()
    Me.Panel1.ResumeLayout(False)
    Me.Panel2.ResumeLayout(False)
    Me.Panel2.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
End Class

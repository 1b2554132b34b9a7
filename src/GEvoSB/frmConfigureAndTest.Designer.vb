Partial Class frmConfigureAndTest
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigureAndTest))
		Me.SSTab1 = New System.Windows.Forms.TabControl()
		Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
		Me.fraConfigKD = New System.Windows.Forms.GroupBox()
		Me.cboSerialPort = New System.Windows.Forms.ComboBox()
		Me.lblSerialPort = New System.Windows.Forms.Label()
		Me.chkPrintModeSublim = New System.Windows.Forms.CheckBox()
		Me.fraAdjust = New System.Windows.Forms.GroupBox()
		Me.gnumLuminosity = New GXNumeric.GNumeric()
		Me.gnumContrast = New GXNumeric.GNumeric()
		Me.lblContrast = New System.Windows.Forms.Label()
		Me.lblLuminosity = New System.Windows.Forms.Label()
		Me.chkTurnFormat = New System.Windows.Forms.CheckBox()
		Me.chkCompatCO370 = New System.Windows.Forms.CheckBox()
		Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
		Me.cmdReadKeycardExternal = New System.Windows.Forms.Button()
		Me.CmdVersion = New System.Windows.Forms.Button()
		Me.cboStack = New System.Windows.Forms.ComboBox()
		Me.cmdTestStacker = New System.Windows.Forms.Button()
		Me.cmdEjectBack = New System.Windows.Forms.Button()
		Me.cmdEjectFront = New System.Windows.Forms.Button()
		Me.cmdTestPrint = New System.Windows.Forms.Button()
		Me.cmdReadKeycardInternal = New System.Windows.Forms.Button()
		Me.txtDisplay = New System.Windows.Forms.TextBox()
		Me.cmdMoveToPrintHead = New System.Windows.Forms.Button()
		Me.cmdMoveToAntenna = New System.Windows.Forms.Button()
		Me.lblFeeder = New System.Windows.Forms.Label()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.lblKDModel = New System.Windows.Forms.Label()
		Me.optKDDuo = New System.Windows.Forms.RadioButton()
		Me.optKDGate = New System.Windows.Forms.RadioButton()
		Me.SSTab1.SuspendLayout()
		Me._SSTab1_TabPage0.SuspendLayout()
		Me.fraConfigKD.SuspendLayout()
		Me.fraAdjust.SuspendLayout()
		CType(Me.gnumLuminosity, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.gnumContrast, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._SSTab1_TabPage1.SuspendLayout()
		Me.SuspendLayout()
		'
		'SSTab1
		'
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
		Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
		Me.SSTab1.Location = New System.Drawing.Point(9, 10)
		Me.SSTab1.Name = "SSTab1"
		Me.SSTab1.SelectedIndex = 0
		Me.SSTab1.Size = New System.Drawing.Size(681, 419)
		Me.SSTab1.TabIndex = 0
		'
		'_SSTab1_TabPage0
		'
		Me._SSTab1_TabPage0.Controls.Add(Me.fraConfigKD)
		Me._SSTab1_TabPage0.Controls.Add(Me.chkPrintModeSublim)
		Me._SSTab1_TabPage0.Controls.Add(Me.fraAdjust)
		Me._SSTab1_TabPage0.Controls.Add(Me.chkTurnFormat)
		Me._SSTab1_TabPage0.Controls.Add(Me.chkCompatCO370)
		Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
		Me._SSTab1_TabPage0.Size = New System.Drawing.Size(673, 393)
		Me._SSTab1_TabPage0.TabIndex = 0
		Me._SSTab1_TabPage0.Text = "Config"
		'
		'fraConfigKD
		'
		Me.fraConfigKD.BackColor = System.Drawing.SystemColors.Control
		Me.fraConfigKD.Controls.Add(Me.optKDGate)
		Me.fraConfigKD.Controls.Add(Me.optKDDuo)
		Me.fraConfigKD.Controls.Add(Me.lblKDModel)
		Me.fraConfigKD.Controls.Add(Me.cboSerialPort)
		Me.fraConfigKD.Controls.Add(Me.lblSerialPort)
		Me.fraConfigKD.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraConfigKD.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraConfigKD.Location = New System.Drawing.Point(20, 235)
		Me.fraConfigKD.Name = "fraConfigKD"
		Me.fraConfigKD.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraConfigKD.Size = New System.Drawing.Size(638, 123)
		Me.fraConfigKD.TabIndex = 8
		Me.fraConfigKD.TabStop = False
		Me.fraConfigKD.Text = "fraConfigKD"
		'
		'cboSerialPort
		'
		Me.cboSerialPort.BackColor = System.Drawing.SystemColors.Window
		Me.cboSerialPort.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboSerialPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboSerialPort.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboSerialPort.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboSerialPort.Location = New System.Drawing.Point(125, 72)
		Me.cboSerialPort.Name = "cboSerialPort"
		Me.cboSerialPort.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboSerialPort.Size = New System.Drawing.Size(81, 24)
		Me.cboSerialPort.TabIndex = 10
		'
		'lblSerialPort
		'
		Me.lblSerialPort.AutoSize = True
		Me.lblSerialPort.BackColor = System.Drawing.SystemColors.Control
		Me.lblSerialPort.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSerialPort.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSerialPort.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSerialPort.Location = New System.Drawing.Point(10, 76)
		Me.lblSerialPort.Name = "lblSerialPort"
		Me.lblSerialPort.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSerialPort.Size = New System.Drawing.Size(77, 16)
		Me.lblSerialPort.TabIndex = 9
		Me.lblSerialPort.Text = "Serial Port :"
		'
		'chkPrintModeSublim
		'
		Me.chkPrintModeSublim.BackColor = System.Drawing.SystemColors.Control
		Me.chkPrintModeSublim.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkPrintModeSublim.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkPrintModeSublim.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkPrintModeSublim.Location = New System.Drawing.Point(20, 20)
		Me.chkPrintModeSublim.Name = "chkPrintModeSublim"
		Me.chkPrintModeSublim.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkPrintModeSublim.Size = New System.Drawing.Size(281, 20)
		Me.chkPrintModeSublim.TabIndex = 1
		Me.chkPrintModeSublim.Text = "Impression Sublimation "
		Me.chkPrintModeSublim.UseVisualStyleBackColor = False
		'
		'fraAdjust
		'
		Me.fraAdjust.BackColor = System.Drawing.SystemColors.Control
		Me.fraAdjust.Controls.Add(Me.gnumLuminosity)
		Me.fraAdjust.Controls.Add(Me.gnumContrast)
		Me.fraAdjust.Controls.Add(Me.lblContrast)
		Me.fraAdjust.Controls.Add(Me.lblLuminosity)
		Me.fraAdjust.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraAdjust.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraAdjust.Location = New System.Drawing.Point(20, 114)
		Me.fraAdjust.Name = "fraAdjust"
		Me.fraAdjust.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraAdjust.Size = New System.Drawing.Size(251, 96)
		Me.fraAdjust.TabIndex = 3
		Me.fraAdjust.TabStop = False
		Me.fraAdjust.Text = "fraAdjust"
		'
		'gnumLuminosity
		'
		Me.gnumLuminosity.BackColor = System.Drawing.SystemColors.Window
		Me.gnumLuminosity.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.gnumLuminosity.FontSize = CType(10, Short)
		Me.gnumLuminosity.GAllowEmpty = False
		Me.gnumLuminosity.GEnabled = True
		Me.gnumLuminosity.Location = New System.Drawing.Point(199, 26)
		Me.gnumLuminosity.Name = "gnumLuminosity"
		Me.gnumLuminosity.Negative = True
		Me.gnumLuminosity.Size = New System.Drawing.Size(41, 23)
		Me.gnumLuminosity.TabIndex = 5
		Me.gnumLuminosity.ViewFormat = ""
		'
		'gnumContrast
		'
		Me.gnumContrast.BackColor = System.Drawing.SystemColors.Window
		Me.gnumContrast.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.gnumContrast.FontSize = CType(10, Short)
		Me.gnumContrast.GAllowEmpty = False
		Me.gnumContrast.GEnabled = True
		Me.gnumContrast.Location = New System.Drawing.Point(199, 61)
		Me.gnumContrast.Name = "gnumContrast"
		Me.gnumContrast.Negative = True
		Me.gnumContrast.Size = New System.Drawing.Size(41, 23)
		Me.gnumContrast.TabIndex = 7
		Me.gnumContrast.ViewFormat = ""
		'
		'lblContrast
		'
		Me.lblContrast.AutoSize = True
		Me.lblContrast.BackColor = System.Drawing.SystemColors.Control
		Me.lblContrast.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblContrast.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblContrast.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblContrast.Location = New System.Drawing.Point(10, 64)
		Me.lblContrast.Name = "lblContrast"
		Me.lblContrast.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblContrast.Size = New System.Drawing.Size(57, 16)
		Me.lblContrast.TabIndex = 6
		Me.lblContrast.Text = "Constast"
		'
		'lblLuminosity
		'
		Me.lblLuminosity.AutoSize = True
		Me.lblLuminosity.BackColor = System.Drawing.SystemColors.Control
		Me.lblLuminosity.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLuminosity.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLuminosity.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLuminosity.Location = New System.Drawing.Point(10, 29)
		Me.lblLuminosity.Name = "lblLuminosity"
		Me.lblLuminosity.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLuminosity.Size = New System.Drawing.Size(68, 16)
		Me.lblLuminosity.TabIndex = 4
		Me.lblLuminosity.Text = "Luminosity"
		'
		'chkTurnFormat
		'
		Me.chkTurnFormat.BackColor = System.Drawing.SystemColors.Control
		Me.chkTurnFormat.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkTurnFormat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkTurnFormat.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkTurnFormat.Location = New System.Drawing.Point(20, 54)
		Me.chkTurnFormat.Name = "chkTurnFormat"
		Me.chkTurnFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkTurnFormat.Size = New System.Drawing.Size(271, 20)
		Me.chkTurnFormat.TabIndex = 2
		Me.chkTurnFormat.Text = "Turn format"
		Me.chkTurnFormat.UseVisualStyleBackColor = False
		'
		'chkCompatCO370
		'
		Me.chkCompatCO370.BackColor = System.Drawing.SystemColors.Control
		Me.chkCompatCO370.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCompatCO370.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkCompatCO370.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkCompatCO370.Location = New System.Drawing.Point(20, 88)
		Me.chkCompatCO370.Name = "chkCompatCO370"
		Me.chkCompatCO370.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCompatCO370.Size = New System.Drawing.Size(271, 20)
		Me.chkCompatCO370.TabIndex = 24
		Me.chkCompatCO370.Text = "Compatibilty CO370"
		Me.chkCompatCO370.UseVisualStyleBackColor = False
		'
		'_SSTab1_TabPage1
		'
		Me._SSTab1_TabPage1.Controls.Add(Me.cmdReadKeycardExternal)
		Me._SSTab1_TabPage1.Controls.Add(Me.CmdVersion)
		Me._SSTab1_TabPage1.Controls.Add(Me.cboStack)
		Me._SSTab1_TabPage1.Controls.Add(Me.cmdTestStacker)
		Me._SSTab1_TabPage1.Controls.Add(Me.cmdEjectBack)
		Me._SSTab1_TabPage1.Controls.Add(Me.cmdEjectFront)
		Me._SSTab1_TabPage1.Controls.Add(Me.cmdTestPrint)
		Me._SSTab1_TabPage1.Controls.Add(Me.cmdReadKeycardInternal)
		Me._SSTab1_TabPage1.Controls.Add(Me.txtDisplay)
		Me._SSTab1_TabPage1.Controls.Add(Me.cmdMoveToPrintHead)
		Me._SSTab1_TabPage1.Controls.Add(Me.cmdMoveToAntenna)
		Me._SSTab1_TabPage1.Controls.Add(Me.lblFeeder)
		Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
		Me._SSTab1_TabPage1.Size = New System.Drawing.Size(673, 393)
		Me._SSTab1_TabPage1.TabIndex = 1
		Me._SSTab1_TabPage1.Text = "Test"
		'
		'cmdReadKeycardExternal
		'
		Me.cmdReadKeycardExternal.BackColor = System.Drawing.SystemColors.Control
		Me.cmdReadKeycardExternal.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdReadKeycardExternal.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdReadKeycardExternal.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdReadKeycardExternal.Location = New System.Drawing.Point(18, 299)
		Me.cmdReadKeycardExternal.Name = "cmdReadKeycardExternal"
		Me.cmdReadKeycardExternal.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdReadKeycardExternal.Size = New System.Drawing.Size(197, 29)
		Me.cmdReadKeycardExternal.TabIndex = 26
		Me.cmdReadKeycardExternal.Text = "Read KeyCard External"
		Me.cmdReadKeycardExternal.UseVisualStyleBackColor = True
		'
		'CmdVersion
		'
		Me.CmdVersion.Location = New System.Drawing.Point(14, 334)
		Me.CmdVersion.Name = "CmdVersion"
		Me.CmdVersion.Size = New System.Drawing.Size(197, 29)
		Me.CmdVersion.TabIndex = 25
		Me.CmdVersion.Text = "Version"
		Me.CmdVersion.UseVisualStyleBackColor = True
		'
		'cboStack
		'
		Me.cboStack.BackColor = System.Drawing.SystemColors.Window
		Me.cboStack.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboStack.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboStack.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboStack.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboStack.Location = New System.Drawing.Point(93, 16)
		Me.cboStack.Name = "cboStack"
		Me.cboStack.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboStack.Size = New System.Drawing.Size(118, 24)
		Me.cboStack.TabIndex = 15
		'
		'cmdTestStacker
		'
		Me.cmdTestStacker.BackColor = System.Drawing.SystemColors.Control
		Me.cmdTestStacker.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdTestStacker.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdTestStacker.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdTestStacker.Location = New System.Drawing.Point(18, 228)
		Me.cmdTestStacker.Name = "cmdTestStacker"
		Me.cmdTestStacker.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdTestStacker.Size = New System.Drawing.Size(197, 29)
		Me.cmdTestStacker.TabIndex = 21
		Me.cmdTestStacker.Text = "Test Stacker"
		Me.cmdTestStacker.UseVisualStyleBackColor = True
		'
		'cmdEjectBack
		'
		Me.cmdEjectBack.BackColor = System.Drawing.SystemColors.Control
		Me.cmdEjectBack.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdEjectBack.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdEjectBack.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdEjectBack.Location = New System.Drawing.Point(18, 156)
		Me.cmdEjectBack.Name = "cmdEjectBack"
		Me.cmdEjectBack.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdEjectBack.Size = New System.Drawing.Size(197, 29)
		Me.cmdEjectBack.TabIndex = 19
		Me.cmdEjectBack.Text = "Eject back"
		Me.cmdEjectBack.UseVisualStyleBackColor = True
		'
		'cmdEjectFront
		'
		Me.cmdEjectFront.BackColor = System.Drawing.SystemColors.Control
		Me.cmdEjectFront.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdEjectFront.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdEjectFront.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdEjectFront.Location = New System.Drawing.Point(18, 120)
		Me.cmdEjectFront.Name = "cmdEjectFront"
		Me.cmdEjectFront.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdEjectFront.Size = New System.Drawing.Size(197, 29)
		Me.cmdEjectFront.TabIndex = 18
		Me.cmdEjectFront.Text = "Ejection Front"
		Me.cmdEjectFront.UseVisualStyleBackColor = True
		'
		'cmdTestPrint
		'
		Me.cmdTestPrint.BackColor = System.Drawing.SystemColors.Control
		Me.cmdTestPrint.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdTestPrint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdTestPrint.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdTestPrint.Location = New System.Drawing.Point(18, 192)
		Me.cmdTestPrint.Name = "cmdTestPrint"
		Me.cmdTestPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdTestPrint.Size = New System.Drawing.Size(197, 29)
		Me.cmdTestPrint.TabIndex = 20
		Me.cmdTestPrint.Text = "Test Print"
		Me.cmdTestPrint.UseVisualStyleBackColor = True
		'
		'cmdReadKeycardInternal
		'
		Me.cmdReadKeycardInternal.BackColor = System.Drawing.SystemColors.Control
		Me.cmdReadKeycardInternal.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdReadKeycardInternal.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdReadKeycardInternal.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdReadKeycardInternal.Location = New System.Drawing.Point(18, 264)
		Me.cmdReadKeycardInternal.Name = "cmdReadKeycardInternal"
		Me.cmdReadKeycardInternal.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdReadKeycardInternal.Size = New System.Drawing.Size(197, 29)
		Me.cmdReadKeycardInternal.TabIndex = 22
		Me.cmdReadKeycardInternal.Text = "Read KeyCard Internal"
		Me.cmdReadKeycardInternal.UseVisualStyleBackColor = True
		'
		'txtDisplay
		'
		Me.txtDisplay.AcceptsReturn = True
		Me.txtDisplay.BackColor = System.Drawing.SystemColors.Window
		Me.txtDisplay.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDisplay.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDisplay.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDisplay.Location = New System.Drawing.Point(235, 16)
		Me.txtDisplay.MaxLength = 0
		Me.txtDisplay.Multiline = True
		Me.txtDisplay.Name = "txtDisplay"
		Me.txtDisplay.ReadOnly = True
		Me.txtDisplay.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDisplay.Size = New System.Drawing.Size(435, 362)
		Me.txtDisplay.TabIndex = 23
		'
		'cmdMoveToPrintHead
		'
		Me.cmdMoveToPrintHead.BackColor = System.Drawing.SystemColors.Control
		Me.cmdMoveToPrintHead.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdMoveToPrintHead.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdMoveToPrintHead.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdMoveToPrintHead.Location = New System.Drawing.Point(18, 84)
		Me.cmdMoveToPrintHead.Name = "cmdMoveToPrintHead"
		Me.cmdMoveToPrintHead.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdMoveToPrintHead.Size = New System.Drawing.Size(197, 29)
		Me.cmdMoveToPrintHead.TabIndex = 17
		Me.cmdMoveToPrintHead.Text = "MoveToPrintHead"
		Me.cmdMoveToPrintHead.UseVisualStyleBackColor = True
		'
		'cmdMoveToAntenna
		'
		Me.cmdMoveToAntenna.BackColor = System.Drawing.SystemColors.Control
		Me.cmdMoveToAntenna.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdMoveToAntenna.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdMoveToAntenna.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdMoveToAntenna.Location = New System.Drawing.Point(18, 48)
		Me.cmdMoveToAntenna.Name = "cmdMoveToAntenna"
		Me.cmdMoveToAntenna.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdMoveToAntenna.Size = New System.Drawing.Size(197, 29)
		Me.cmdMoveToAntenna.TabIndex = 16
		Me.cmdMoveToAntenna.Text = "MoveToAntenna"
		Me.cmdMoveToAntenna.UseVisualStyleBackColor = True
		'
		'lblFeeder
		'
		Me.lblFeeder.BackColor = System.Drawing.SystemColors.Control
		Me.lblFeeder.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFeeder.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFeeder.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFeeder.Location = New System.Drawing.Point(20, 16)
		Me.lblFeeder.Name = "lblFeeder"
		Me.lblFeeder.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFeeder.Size = New System.Drawing.Size(66, 19)
		Me.lblFeeder.TabIndex = 14
		Me.lblFeeder.Text = "Feeder :"
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(610, 435)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
		Me.cmdCancel.TabIndex = 13
		Me.cmdCancel.Text = "cmdCancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(524, 435)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(80, 27)
		Me.cmdOK.TabIndex = 12
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'lblKDModel
		'
		Me.lblKDModel.AutoSize = True
		Me.lblKDModel.Location = New System.Drawing.Point(10, 31)
		Me.lblKDModel.Name = "lblKDModel"
		Me.lblKDModel.Size = New System.Drawing.Size(70, 16)
		Me.lblKDModel.TabIndex = 11
		Me.lblKDModel.Text = "lblKDModel"
		'
		'optKDDuo
		'
		Me.optKDDuo.AutoSize = True
		Me.optKDDuo.Location = New System.Drawing.Point(125, 27)
		Me.optKDDuo.Name = "optKDDuo"
		Me.optKDDuo.Size = New System.Drawing.Size(81, 20)
		Me.optKDDuo.TabIndex = 12
		Me.optKDDuo.TabStop = True
		Me.optKDDuo.Text = "optKDDuo"
		Me.optKDDuo.UseVisualStyleBackColor = True
		'
		'optKDGate
		'
		Me.optKDGate.AutoSize = True
		Me.optKDGate.Location = New System.Drawing.Point(326, 27)
		Me.optKDGate.Name = "optKDGate"
		Me.optKDGate.Size = New System.Drawing.Size(85, 20)
		Me.optKDGate.TabIndex = 13
		Me.optKDGate.TabStop = True
		Me.optKDGate.Text = "optKDGate"
		Me.optKDGate.UseVisualStyleBackColor = True
		'
		'frmConfigureAndTest
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(702, 474)
		Me.Controls.Add(Me.SSTab1)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmConfigureAndTest"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "frmConfigureAndTest"
		Me.SSTab1.ResumeLayout(False)
		Me._SSTab1_TabPage0.ResumeLayout(False)
		Me.fraConfigKD.ResumeLayout(False)
		Me.fraConfigKD.PerformLayout()
		Me.fraAdjust.ResumeLayout(False)
		Me.fraAdjust.PerformLayout()
		CType(Me.gnumLuminosity, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.gnumContrast, System.ComponentModel.ISupportInitialize).EndInit()
		Me._SSTab1_TabPage1.ResumeLayout(False)
		Me._SSTab1_TabPage1.PerformLayout()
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
	Private components As System.ComponentModel.IContainer
	Public WithEvents cboSerialPort As System.Windows.Forms.ComboBox
	Public WithEvents lblSerialPort As System.Windows.Forms.Label
    Public WithEvents fraConfigKD As System.Windows.Forms.GroupBox
    Public WithEvents chkPrintModeSublim As System.Windows.Forms.CheckBox
    Public WithEvents gnumLuminosity As GXNumeric.GNumeric
    Public WithEvents gnumContrast As GXNumeric.GNumeric
    Public WithEvents lblContrast As System.Windows.Forms.Label
    Public WithEvents lblLuminosity As System.Windows.Forms.Label
    Public WithEvents fraAdjust As System.Windows.Forms.GroupBox
	Public WithEvents chkTurnFormat As System.Windows.Forms.CheckBox
	Public WithEvents chkCompatCO370 As System.Windows.Forms.CheckBox
	Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents cboStack As System.Windows.Forms.ComboBox
	Public WithEvents cmdTestStacker As System.Windows.Forms.Button
	Public WithEvents cmdEjectBack As System.Windows.Forms.Button
	Public WithEvents cmdEjectFront As System.Windows.Forms.Button
	Public WithEvents cmdTestPrint As System.Windows.Forms.Button
	Public WithEvents cmdReadKeycardInternal As System.Windows.Forms.Button
	Public WithEvents txtDisplay As System.Windows.Forms.TextBox
	Public WithEvents cmdMoveToPrintHead As System.Windows.Forms.Button
	Public WithEvents cmdMoveToAntenna As System.Windows.Forms.Button
	Public WithEvents lblFeeder As System.Windows.Forms.Label
    Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents SSTab1 As System.Windows.Forms.TabControl
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdReadKeycardExternal As System.Windows.Forms.Button
    Friend WithEvents optKDGate As System.Windows.Forms.RadioButton
    Friend WithEvents optKDDuo As System.Windows.Forms.RadioButton
    Friend WithEvents lblKDModel As System.Windows.Forms.Label
    Friend WithEvents CmdVersion As System.Windows.Forms.Button
#End Region
End Class

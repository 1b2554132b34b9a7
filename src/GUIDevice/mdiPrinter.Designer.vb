<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class mdiPrinter
#Region "Windows Form Designer generated code "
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
	Public WithEvents mskName As GXMask.GMask
	Public WithEvents cmdDiscPath As System.Windows.Forms.Button
	Public WithEvents txtDiscPath As System.Windows.Forms.TextBox
	Public WithEvents fraConnectDisc As System.Windows.Forms.Panel
	Public WithEvents CmbPortP As System.Windows.Forms.ComboBox
	Public WithEvents lblParallelPort As System.Windows.Forms.Label
	Public WithEvents fraConnectParallel As System.Windows.Forms.Panel
	Public WithEvents _optConnect_4 As System.Windows.Forms.RadioButton
	Public WithEvents _optConnect_3 As System.Windows.Forms.RadioButton
	Public WithEvents _optConnect_2 As System.Windows.Forms.RadioButton
	Public WithEvents _optConnect_1 As System.Windows.Forms.RadioButton
	Public WithEvents _optConnect_0 As System.Windows.Forms.RadioButton
	Public WithEvents cmbWinPrinter As System.Windows.Forms.ComboBox
	Public WithEvents fraConnectWinPrinter As System.Windows.Forms.Panel
	Public WithEvents CmbPortS As System.Windows.Forms.ComboBox
	Public WithEvents CmbSpeed As System.Windows.Forms.ComboBox
	Public WithEvents CmbStopbit As System.Windows.Forms.ComboBox
	Public WithEvents CmbWordLenght As System.Windows.Forms.ComboBox
	Public WithEvents CmbParity As System.Windows.Forms.ComboBox
	Public WithEvents lblSpeed As System.Windows.Forms.Label
	Public WithEvents lblParity As System.Windows.Forms.Label
	Public WithEvents lblStopBit As System.Windows.Forms.Label
	Public WithEvents lblLongWord As System.Windows.Forms.Label
	Public WithEvents lblSerialPort As System.Windows.Forms.Label
	Public WithEvents fraConnectSerial As System.Windows.Forms.Panel
	Public WithEvents fraConnectUSB As System.Windows.Forms.Panel
	Public WithEvents fraConnect As System.Windows.Forms.GroupBox
	Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents cmdConfigureAndTest As System.Windows.Forms.Button
	Public WithEvents optAllCut As System.Windows.Forms.RadioButton
	Public WithEvents optGroupCut As System.Windows.Forms.RadioButton
	Public WithEvents optWithoutCut As System.Windows.Forms.RadioButton
	Public WithEvents FrmCut As System.Windows.Forms.GroupBox
	Public WithEvents GNumDecalY As GXNumeric.GNumeric
	Public WithEvents GNumDecalX As GXNumeric.GNumeric
	Public WithEvents lblDecalY As System.Windows.Forms.Label
	Public WithEvents lblDecalX As System.Windows.Forms.Label
	Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents TDBGrid1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	Public WithEvents _SSTab1_TabPage2 As System.Windows.Forms.TabPage
	Public WithEvents SSTab1 As System.Windows.Forms.TabControl
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents CmdOk As System.Windows.Forms.Button
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	Public WithEvents lblLocal As System.Windows.Forms.Label
	Public WithEvents lblType As System.Windows.Forms.Label
	Public WithEvents lblTypeValue As System.Windows.Forms.Label
	Public WithEvents FraId As System.Windows.Forms.GroupBox
	Public WithEvents lblName As System.Windows.Forms.Label
	Friend WithEvents fraUSBManualSelection As System.Windows.Forms.GroupBox
    Friend WithEvents chkAutoSelectUSBDevice As System.Windows.Forms.CheckBox
	Friend WithEvents cmdRefreshUSBDeviceList As System.Windows.Forms.Button
	Friend WithEvents cboUSBDevices As System.Windows.Forms.ComboBox
	Friend WithEvents _optConnect_6 As System.Windows.Forms.RadioButton
	Friend WithEvents fraConnectURL As System.Windows.Forms.Panel
	Friend WithEvents txtURL As System.Windows.Forms.TextBox
    Public WithEvents _optConnect_5 As System.Windows.Forms.RadioButton
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiPrinter))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.mskName = New GXMask.GMask()
		Me.SSTab1 = New System.Windows.Forms.TabControl()
		Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
		Me.fraConnect = New System.Windows.Forms.GroupBox()
		Me.fraConnectURL = New System.Windows.Forms.Panel()
		Me.txtURL = New System.Windows.Forms.TextBox()
		Me._optConnect_6 = New System.Windows.Forms.RadioButton()
		Me._optConnect_5 = New System.Windows.Forms.RadioButton()
		Me._optConnect_4 = New System.Windows.Forms.RadioButton()
		Me._optConnect_3 = New System.Windows.Forms.RadioButton()
		Me._optConnect_2 = New System.Windows.Forms.RadioButton()
		Me._optConnect_1 = New System.Windows.Forms.RadioButton()
		Me._optConnect_0 = New System.Windows.Forms.RadioButton()
		Me.fraConnectUSB = New System.Windows.Forms.Panel()
		Me.fraUSBManualSelection = New System.Windows.Forms.GroupBox()
		Me.cmdRefreshUSBDeviceList = New System.Windows.Forms.Button()
		Me.cboUSBDevices = New System.Windows.Forms.ComboBox()
		Me.chkAutoSelectUSBDevice = New System.Windows.Forms.CheckBox()
		Me.fraConnectParallel = New System.Windows.Forms.Panel()
		Me.CmbPortP = New System.Windows.Forms.ComboBox()
		Me.lblParallelPort = New System.Windows.Forms.Label()
		Me.fraConnectSerial = New System.Windows.Forms.Panel()
		Me.CmbPortS = New System.Windows.Forms.ComboBox()
		Me.CmbSpeed = New System.Windows.Forms.ComboBox()
		Me.CmbStopbit = New System.Windows.Forms.ComboBox()
		Me.CmbWordLenght = New System.Windows.Forms.ComboBox()
		Me.CmbParity = New System.Windows.Forms.ComboBox()
		Me.lblSpeed = New System.Windows.Forms.Label()
		Me.lblParity = New System.Windows.Forms.Label()
		Me.lblStopBit = New System.Windows.Forms.Label()
		Me.lblLongWord = New System.Windows.Forms.Label()
		Me.lblSerialPort = New System.Windows.Forms.Label()
		Me.fraConnectDisc = New System.Windows.Forms.Panel()
		Me.cmdDiscPath = New System.Windows.Forms.Button()
		Me.txtDiscPath = New System.Windows.Forms.TextBox()
		Me.fraConnectWinPrinter = New System.Windows.Forms.Panel()
		Me.cmbWinPrinter = New System.Windows.Forms.ComboBox()
		Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
		Me.cmdConfigureAndTest = New System.Windows.Forms.Button()
		Me.FrmCut = New System.Windows.Forms.GroupBox()
		Me.optAllCut = New System.Windows.Forms.RadioButton()
		Me.optGroupCut = New System.Windows.Forms.RadioButton()
		Me.optWithoutCut = New System.Windows.Forms.RadioButton()
		Me.GNumDecalY = New GXNumeric.GNumeric()
		Me.GNumDecalX = New GXNumeric.GNumeric()
		Me.lblDecalY = New System.Windows.Forms.Label()
		Me.lblDecalX = New System.Windows.Forms.Label()
		Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
		Me.TDBGrid1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
		Me.cmdHelp = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.CmdOk = New System.Windows.Forms.Button()
		Me.FraId = New System.Windows.Forms.GroupBox()
		Me.Picture1 = New System.Windows.Forms.PictureBox()
		Me.lblLocal = New System.Windows.Forms.Label()
		Me.lblType = New System.Windows.Forms.Label()
		Me.lblTypeValue = New System.Windows.Forms.Label()
		Me.lblName = New System.Windows.Forms.Label()
		CType(Me.mskName, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SSTab1.SuspendLayout()
		Me._SSTab1_TabPage0.SuspendLayout()
		Me.fraConnect.SuspendLayout()
		Me.fraConnectURL.SuspendLayout()
		Me.fraConnectUSB.SuspendLayout()
		Me.fraUSBManualSelection.SuspendLayout()
		Me.fraConnectParallel.SuspendLayout()
		Me.fraConnectSerial.SuspendLayout()
		Me.fraConnectDisc.SuspendLayout()
		Me.fraConnectWinPrinter.SuspendLayout()
		Me._SSTab1_TabPage1.SuspendLayout()
		Me.FrmCut.SuspendLayout()
		CType(Me.GNumDecalY, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GNumDecalX, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._SSTab1_TabPage2.SuspendLayout()
		CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.FraId.SuspendLayout()
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'mskName
		'
		Me.mskName.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.mskName.BackColor = System.Drawing.SystemColors.Window
		Me.mskName.BorderStyle = CShort(1)
		Me.mskName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskName.FontBold = False
		Me.mskName.FontSize = CShort(10)
		Me.mskName.GEnabled = True
		Me.mskName.Location = New System.Drawing.Point(112, 86)
		Me.mskName.Mask = Nothing
		Me.mskName.MaxLength = CShort(32)
		Me.mskName.Name = "mskName"
		Me.mskName.PasswordChar = ""
		Me.mskName.PromptInclude = False
		Me.mskName.Size = New System.Drawing.Size(456, 23)
		Me.mskName.TabIndex = 3
		Me.mskName.UpperLower = True
		'
		'SSTab1
		'
		Me.SSTab1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
		Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
		Me.SSTab1.Location = New System.Drawing.Point(8, 131)
		Me.SSTab1.Name = "SSTab1"
		Me.SSTab1.SelectedIndex = 0
		Me.SSTab1.Size = New System.Drawing.Size(560, 281)
		Me.SSTab1.TabIndex = 5
		'
		'_SSTab1_TabPage0
		'
		Me._SSTab1_TabPage0.Controls.Add(Me.fraConnect)
		Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
		Me._SSTab1_TabPage0.Size = New System.Drawing.Size(552, 255)
		Me._SSTab1_TabPage0.TabIndex = 0
		Me._SSTab1_TabPage0.Text = "Communication"
		'
		'fraConnect
		'
		Me.fraConnect.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.fraConnect.BackColor = System.Drawing.SystemColors.Control
		Me.fraConnect.Controls.Add(Me.fraConnectURL)
		Me.fraConnect.Controls.Add(Me._optConnect_6)
		Me.fraConnect.Controls.Add(Me._optConnect_5)
		Me.fraConnect.Controls.Add(Me._optConnect_4)
		Me.fraConnect.Controls.Add(Me._optConnect_3)
		Me.fraConnect.Controls.Add(Me._optConnect_2)
		Me.fraConnect.Controls.Add(Me._optConnect_1)
		Me.fraConnect.Controls.Add(Me._optConnect_0)
		Me.fraConnect.Controls.Add(Me.fraConnectUSB)
		Me.fraConnect.Controls.Add(Me.fraConnectParallel)
		Me.fraConnect.Controls.Add(Me.fraConnectSerial)
		Me.fraConnect.Controls.Add(Me.fraConnectDisc)
		Me.fraConnect.Controls.Add(Me.fraConnectWinPrinter)
		Me.fraConnect.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraConnect.Location = New System.Drawing.Point(11, 9)
		Me.fraConnect.Name = "fraConnect"
		Me.fraConnect.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraConnect.Size = New System.Drawing.Size(526, 234)
		Me.fraConnect.TabIndex = 4
		Me.fraConnect.TabStop = False
		Me.fraConnect.Text = "fraConnect"
		Me.fraConnect.UseCompatibleTextRendering = True
		'
		'fraConnectURL
		'
		Me.fraConnectURL.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.fraConnectURL.Controls.Add(Me.txtURL)
		Me.fraConnectURL.Location = New System.Drawing.Point(119, 200)
		Me.fraConnectURL.Name = "fraConnectURL"
		Me.fraConnectURL.Size = New System.Drawing.Size(401, 28)
		Me.fraConnectURL.TabIndex = 51
		'
		'txtURL
		'
		Me.txtURL.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.txtURL.Location = New System.Drawing.Point(6, 2)
		Me.txtURL.Name = "txtURL"
		Me.txtURL.Size = New System.Drawing.Size(392, 23)
		Me.txtURL.TabIndex = 0
		'
		'_optConnect_6
		'
		Me._optConnect_6.AutoSize = True
		Me._optConnect_6.Location = New System.Drawing.Point(16, 207)
		Me._optConnect_6.Name = "_optConnect_6"
		Me._optConnect_6.Size = New System.Drawing.Size(66, 20)
		Me._optConnect_6.TabIndex = 50
		Me._optConnect_6.TabStop = True
		Me._optConnect_6.Text = "optURL"
		Me._optConnect_6.UseVisualStyleBackColor = True
		'
		'_optConnect_5
		'
		Me._optConnect_5.AutoSize = True
		Me._optConnect_5.BackColor = System.Drawing.SystemColors.Control
		Me._optConnect_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._optConnect_5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optConnect_5.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optConnect_5.Location = New System.Drawing.Point(16, 180)
		Me._optConnect_5.Name = "_optConnect_5"
		Me._optConnect_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optConnect_5.Size = New System.Drawing.Size(97, 20)
		Me._optConnect_5.TabIndex = 49
		Me._optConnect_5.TabStop = True
		Me._optConnect_5.Text = "optKeyboard"
		Me._optConnect_5.UseVisualStyleBackColor = False
		'
		'_optConnect_4
		'
		Me._optConnect_4.AutoSize = True
		Me._optConnect_4.BackColor = System.Drawing.SystemColors.Control
		Me._optConnect_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._optConnect_4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optConnect_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optConnect_4.Location = New System.Drawing.Point(16, 149)
		Me._optConnect_4.Name = "_optConnect_4"
		Me._optConnect_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optConnect_4.Size = New System.Drawing.Size(67, 20)
		Me._optConnect_4.TabIndex = 47
		Me._optConnect_4.TabStop = True
		Me._optConnect_4.Text = "optDisc"
		Me._optConnect_4.UseVisualStyleBackColor = False
		'
		'_optConnect_3
		'
		Me._optConnect_3.AutoSize = True
		Me._optConnect_3.BackColor = System.Drawing.SystemColors.Control
		Me._optConnect_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._optConnect_3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optConnect_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optConnect_3.Location = New System.Drawing.Point(16, 118)
		Me._optConnect_3.Name = "_optConnect_3"
		Me._optConnect_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optConnect_3.Size = New System.Drawing.Size(104, 20)
		Me._optConnect_3.TabIndex = 9
		Me._optConnect_3.TabStop = True
		Me._optConnect_3.Text = "optWinPrinter"
		Me._optConnect_3.UseVisualStyleBackColor = False
		'
		'_optConnect_2
		'
		Me._optConnect_2.AutoSize = True
		Me._optConnect_2.BackColor = System.Drawing.SystemColors.Control
		Me._optConnect_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._optConnect_2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optConnect_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optConnect_2.Location = New System.Drawing.Point(16, 87)
		Me._optConnect_2.Name = "_optConnect_2"
		Me._optConnect_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optConnect_2.Size = New System.Drawing.Size(67, 20)
		Me._optConnect_2.TabIndex = 8
		Me._optConnect_2.TabStop = True
		Me._optConnect_2.Text = "optUSB"
		Me._optConnect_2.UseVisualStyleBackColor = False
		'
		'_optConnect_1
		'
		Me._optConnect_1.AutoSize = True
		Me._optConnect_1.BackColor = System.Drawing.SystemColors.Control
		Me._optConnect_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._optConnect_1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optConnect_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optConnect_1.Location = New System.Drawing.Point(16, 56)
		Me._optConnect_1.Name = "_optConnect_1"
		Me._optConnect_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optConnect_1.Size = New System.Drawing.Size(86, 20)
		Me._optConnect_1.TabIndex = 7
		Me._optConnect_1.TabStop = True
		Me._optConnect_1.Text = "optParallel"
		Me._optConnect_1.UseVisualStyleBackColor = False
		'
		'_optConnect_0
		'
		Me._optConnect_0.AutoSize = True
		Me._optConnect_0.BackColor = System.Drawing.SystemColors.Control
		Me._optConnect_0.Checked = True
		Me._optConnect_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._optConnect_0.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optConnect_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optConnect_0.Location = New System.Drawing.Point(16, 24)
		Me._optConnect_0.Name = "_optConnect_0"
		Me._optConnect_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optConnect_0.Size = New System.Drawing.Size(77, 20)
		Me._optConnect_0.TabIndex = 6
		Me._optConnect_0.TabStop = True
		Me._optConnect_0.Text = "optSerial"
		Me._optConnect_0.UseVisualStyleBackColor = False
		'
		'fraConnectUSB
		'
		Me.fraConnectUSB.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.fraConnectUSB.BackColor = System.Drawing.SystemColors.Control
		Me.fraConnectUSB.Controls.Add(Me.fraUSBManualSelection)
		Me.fraConnectUSB.Controls.Add(Me.chkAutoSelectUSBDevice)
		Me.fraConnectUSB.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraConnectUSB.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraConnectUSB.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraConnectUSB.Location = New System.Drawing.Point(177, 24)
		Me.fraConnectUSB.Name = "fraConnectUSB"
		Me.fraConnectUSB.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraConnectUSB.Size = New System.Drawing.Size(305, 145)
		Me.fraConnectUSB.TabIndex = 42
		Me.fraConnectUSB.Text = "fraConnectArcnet"
		'
		'fraUSBManualSelection
		'
		Me.fraUSBManualSelection.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.fraUSBManualSelection.Controls.Add(Me.cmdRefreshUSBDeviceList)
		Me.fraUSBManualSelection.Controls.Add(Me.cboUSBDevices)
		Me.fraUSBManualSelection.Location = New System.Drawing.Point(16, 41)
		Me.fraUSBManualSelection.Name = "fraUSBManualSelection"
		Me.fraUSBManualSelection.Size = New System.Drawing.Size(282, 100)
		Me.fraUSBManualSelection.TabIndex = 1
		Me.fraUSBManualSelection.TabStop = False
		Me.fraUSBManualSelection.Text = "fraUSBManualSelection"
		'
		'cmdRefreshUSBDeviceList
		'
		Me.cmdRefreshUSBDeviceList.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		Me.cmdRefreshUSBDeviceList.Location = New System.Drawing.Point(196, 62)
		Me.cmdRefreshUSBDeviceList.Name = "cmdRefreshUSBDeviceList"
		Me.cmdRefreshUSBDeviceList.Size = New System.Drawing.Size(80, 27)
		Me.cmdRefreshUSBDeviceList.TabIndex = 1
		Me.cmdRefreshUSBDeviceList.Text = "Refresh"
		Me.cmdRefreshUSBDeviceList.UseVisualStyleBackColor = True
		'
		'cboUSBDevices
		'
		Me.cboUSBDevices.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.cboUSBDevices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboUSBDevices.FormattingEnabled = True
		Me.cboUSBDevices.Location = New System.Drawing.Point(6, 22)
		Me.cboUSBDevices.Name = "cboUSBDevices"
		Me.cboUSBDevices.Size = New System.Drawing.Size(270, 24)
		Me.cboUSBDevices.TabIndex = 0
		'
		'chkAutoSelectUSBDevice
		'
		Me.chkAutoSelectUSBDevice.AutoSize = True
		Me.chkAutoSelectUSBDevice.Location = New System.Drawing.Point(14, 11)
		Me.chkAutoSelectUSBDevice.Name = "chkAutoSelectUSBDevice"
		Me.chkAutoSelectUSBDevice.Size = New System.Drawing.Size(247, 20)
		Me.chkAutoSelectUSBDevice.TabIndex = 0
		Me.chkAutoSelectUSBDevice.Text = "Selection automatique de l'imprimante"
		Me.chkAutoSelectUSBDevice.UseVisualStyleBackColor = True
		'
		'fraConnectParallel
		'
		Me.fraConnectParallel.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.fraConnectParallel.BackColor = System.Drawing.SystemColors.Control
		Me.fraConnectParallel.Controls.Add(Me.CmbPortP)
		Me.fraConnectParallel.Controls.Add(Me.lblParallelPort)
		Me.fraConnectParallel.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraConnectParallel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraConnectParallel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraConnectParallel.Location = New System.Drawing.Point(138, 26)
		Me.fraConnectParallel.Name = "fraConnectParallel"
		Me.fraConnectParallel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraConnectParallel.Size = New System.Drawing.Size(305, 80)
		Me.fraConnectParallel.TabIndex = 28
		Me.fraConnectParallel.Text = "fraConnectParallel"
		'
		'CmbPortP
		'
		Me.CmbPortP.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.CmbPortP.BackColor = System.Drawing.SystemColors.Window
		Me.CmbPortP.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmbPortP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CmbPortP.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmbPortP.ForeColor = System.Drawing.SystemColors.WindowText
		Me.CmbPortP.Location = New System.Drawing.Point(136, 32)
		Me.CmbPortP.Name = "CmbPortP"
		Me.CmbPortP.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmbPortP.Size = New System.Drawing.Size(97, 24)
		Me.CmbPortP.TabIndex = 29
		'
		'lblParallelPort
		'
		Me.lblParallelPort.AutoSize = True
		Me.lblParallelPort.BackColor = System.Drawing.SystemColors.Control
		Me.lblParallelPort.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblParallelPort.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblParallelPort.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblParallelPort.Location = New System.Drawing.Point(16, 32)
		Me.lblParallelPort.Name = "lblParallelPort"
		Me.lblParallelPort.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblParallelPort.Size = New System.Drawing.Size(82, 16)
		Me.lblParallelPort.TabIndex = 30
		Me.lblParallelPort.Text = "ParallelPort :"
		'
		'fraConnectSerial
		'
		Me.fraConnectSerial.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.fraConnectSerial.BackColor = System.Drawing.SystemColors.Control
		Me.fraConnectSerial.Controls.Add(Me.CmbPortS)
		Me.fraConnectSerial.Controls.Add(Me.CmbSpeed)
		Me.fraConnectSerial.Controls.Add(Me.CmbStopbit)
		Me.fraConnectSerial.Controls.Add(Me.CmbWordLenght)
		Me.fraConnectSerial.Controls.Add(Me.CmbParity)
		Me.fraConnectSerial.Controls.Add(Me.lblSpeed)
		Me.fraConnectSerial.Controls.Add(Me.lblParity)
		Me.fraConnectSerial.Controls.Add(Me.lblStopBit)
		Me.fraConnectSerial.Controls.Add(Me.lblLongWord)
		Me.fraConnectSerial.Controls.Add(Me.lblSerialPort)
		Me.fraConnectSerial.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraConnectSerial.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraConnectSerial.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraConnectSerial.Location = New System.Drawing.Point(149, 17)
		Me.fraConnectSerial.Name = "fraConnectSerial"
		Me.fraConnectSerial.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraConnectSerial.Size = New System.Drawing.Size(289, 145)
		Me.fraConnectSerial.TabIndex = 31
		Me.fraConnectSerial.Text = "fraConnectSerial"
		'
		'CmbPortS
		'
		Me.CmbPortS.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.CmbPortS.BackColor = System.Drawing.SystemColors.Window
		Me.CmbPortS.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmbPortS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CmbPortS.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmbPortS.ForeColor = System.Drawing.SystemColors.WindowText
		Me.CmbPortS.Location = New System.Drawing.Point(161, 8)
		Me.CmbPortS.Name = "CmbPortS"
		Me.CmbPortS.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmbPortS.Size = New System.Drawing.Size(97, 24)
		Me.CmbPortS.TabIndex = 36
		'
		'CmbSpeed
		'
		Me.CmbSpeed.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.CmbSpeed.BackColor = System.Drawing.SystemColors.Window
		Me.CmbSpeed.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmbSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CmbSpeed.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmbSpeed.ForeColor = System.Drawing.SystemColors.WindowText
		Me.CmbSpeed.Location = New System.Drawing.Point(161, 32)
		Me.CmbSpeed.Name = "CmbSpeed"
		Me.CmbSpeed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmbSpeed.Size = New System.Drawing.Size(97, 24)
		Me.CmbSpeed.TabIndex = 35
		'
		'CmbStopbit
		'
		Me.CmbStopbit.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.CmbStopbit.BackColor = System.Drawing.SystemColors.Window
		Me.CmbStopbit.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmbStopbit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CmbStopbit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmbStopbit.ForeColor = System.Drawing.SystemColors.WindowText
		Me.CmbStopbit.Location = New System.Drawing.Point(161, 104)
		Me.CmbStopbit.Name = "CmbStopbit"
		Me.CmbStopbit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmbStopbit.Size = New System.Drawing.Size(97, 24)
		Me.CmbStopbit.TabIndex = 34
		'
		'CmbWordLenght
		'
		Me.CmbWordLenght.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.CmbWordLenght.BackColor = System.Drawing.SystemColors.Window
		Me.CmbWordLenght.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmbWordLenght.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CmbWordLenght.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmbWordLenght.ForeColor = System.Drawing.SystemColors.WindowText
		Me.CmbWordLenght.Location = New System.Drawing.Point(161, 56)
		Me.CmbWordLenght.Name = "CmbWordLenght"
		Me.CmbWordLenght.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmbWordLenght.Size = New System.Drawing.Size(97, 24)
		Me.CmbWordLenght.TabIndex = 33
		'
		'CmbParity
		'
		Me.CmbParity.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.CmbParity.BackColor = System.Drawing.SystemColors.Window
		Me.CmbParity.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmbParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CmbParity.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmbParity.ForeColor = System.Drawing.SystemColors.WindowText
		Me.CmbParity.Location = New System.Drawing.Point(161, 80)
		Me.CmbParity.Name = "CmbParity"
		Me.CmbParity.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmbParity.Size = New System.Drawing.Size(97, 24)
		Me.CmbParity.TabIndex = 32
		'
		'lblSpeed
		'
		Me.lblSpeed.AutoSize = True
		Me.lblSpeed.BackColor = System.Drawing.SystemColors.Control
		Me.lblSpeed.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSpeed.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSpeed.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSpeed.Location = New System.Drawing.Point(8, 32)
		Me.lblSpeed.Name = "lblSpeed"
		Me.lblSpeed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSpeed.Size = New System.Drawing.Size(44, 16)
		Me.lblSpeed.TabIndex = 41
		Me.lblSpeed.Text = "Speed"
		'
		'lblParity
		'
		Me.lblParity.AutoSize = True
		Me.lblParity.BackColor = System.Drawing.SystemColors.Control
		Me.lblParity.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblParity.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblParity.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblParity.Location = New System.Drawing.Point(8, 80)
		Me.lblParity.Name = "lblParity"
		Me.lblParity.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblParity.Size = New System.Drawing.Size(40, 16)
		Me.lblParity.TabIndex = 40
		Me.lblParity.Text = "Parity"
		'
		'lblStopBit
		'
		Me.lblStopBit.AutoSize = True
		Me.lblStopBit.BackColor = System.Drawing.SystemColors.Control
		Me.lblStopBit.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStopBit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStopBit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblStopBit.Location = New System.Drawing.Point(8, 104)
		Me.lblStopBit.Name = "lblStopBit"
		Me.lblStopBit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStopBit.Size = New System.Drawing.Size(48, 16)
		Me.lblStopBit.TabIndex = 39
		Me.lblStopBit.Text = "StopBit"
		'
		'lblLongWord
		'
		Me.lblLongWord.AutoSize = True
		Me.lblLongWord.BackColor = System.Drawing.SystemColors.Control
		Me.lblLongWord.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLongWord.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLongWord.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLongWord.Location = New System.Drawing.Point(8, 56)
		Me.lblLongWord.Name = "lblLongWord"
		Me.lblLongWord.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLongWord.Size = New System.Drawing.Size(77, 16)
		Me.lblLongWord.TabIndex = 38
		Me.lblLongWord.Text = "WordLength"
		'
		'lblSerialPort
		'
		Me.lblSerialPort.AutoSize = True
		Me.lblSerialPort.BackColor = System.Drawing.SystemColors.Control
		Me.lblSerialPort.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSerialPort.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSerialPort.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSerialPort.Location = New System.Drawing.Point(8, 8)
		Me.lblSerialPort.Name = "lblSerialPort"
		Me.lblSerialPort.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSerialPort.Size = New System.Drawing.Size(73, 16)
		Me.lblSerialPort.TabIndex = 37
		Me.lblSerialPort.Text = "SerialPort :"
		'
		'fraConnectDisc
		'
		Me.fraConnectDisc.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.fraConnectDisc.BackColor = System.Drawing.SystemColors.Control
		Me.fraConnectDisc.Controls.Add(Me.cmdDiscPath)
		Me.fraConnectDisc.Controls.Add(Me.txtDiscPath)
		Me.fraConnectDisc.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraConnectDisc.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraConnectDisc.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraConnectDisc.Location = New System.Drawing.Point(118, 136)
		Me.fraConnectDisc.Name = "fraConnectDisc"
		Me.fraConnectDisc.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraConnectDisc.Size = New System.Drawing.Size(308, 41)
		Me.fraConnectDisc.TabIndex = 48
		Me.fraConnectDisc.Text = "fraConnectDisc"
		'
		'cmdDiscPath
		'
		Me.cmdDiscPath.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
		Me.cmdDiscPath.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDiscPath.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDiscPath.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
		Me.cmdDiscPath.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDiscPath.Location = New System.Drawing.Point(274, 10)
		Me.cmdDiscPath.Name = "cmdDiscPath"
		Me.cmdDiscPath.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDiscPath.Size = New System.Drawing.Size(30, 24)
		Me.cmdDiscPath.TabIndex = 50
		Me.cmdDiscPath.Text = "..."
		Me.cmdDiscPath.UseVisualStyleBackColor = True
		'
		'txtDiscPath
		'
		Me.txtDiscPath.AcceptsReturn = True
		Me.txtDiscPath.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.txtDiscPath.BackColor = System.Drawing.SystemColors.Window
		Me.txtDiscPath.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDiscPath.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDiscPath.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDiscPath.Location = New System.Drawing.Point(7, 10)
		Me.txtDiscPath.MaxLength = 0
		Me.txtDiscPath.Name = "txtDiscPath"
		Me.txtDiscPath.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDiscPath.Size = New System.Drawing.Size(265, 23)
		Me.txtDiscPath.TabIndex = 49
		Me.txtDiscPath.Text = "txtDiscPath"
		'
		'fraConnectWinPrinter
		'
		Me.fraConnectWinPrinter.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.fraConnectWinPrinter.BackColor = System.Drawing.SystemColors.Control
		Me.fraConnectWinPrinter.Controls.Add(Me.cmbWinPrinter)
		Me.fraConnectWinPrinter.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraConnectWinPrinter.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraConnectWinPrinter.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraConnectWinPrinter.Location = New System.Drawing.Point(180, 33)
		Me.fraConnectWinPrinter.Name = "fraConnectWinPrinter"
		Me.fraConnectWinPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraConnectWinPrinter.Size = New System.Drawing.Size(289, 145)
		Me.fraConnectWinPrinter.TabIndex = 45
		Me.fraConnectWinPrinter.Text = "fraConnectWinPrinter"
		'
		'cmbWinPrinter
		'
		Me.cmbWinPrinter.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.cmbWinPrinter.BackColor = System.Drawing.SystemColors.Window
		Me.cmbWinPrinter.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbWinPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbWinPrinter.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbWinPrinter.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbWinPrinter.Location = New System.Drawing.Point(25, 80)
		Me.cmbWinPrinter.Name = "cmbWinPrinter"
		Me.cmbWinPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbWinPrinter.Size = New System.Drawing.Size(259, 24)
		Me.cmbWinPrinter.TabIndex = 46
		'
		'_SSTab1_TabPage1
		'
		Me._SSTab1_TabPage1.Controls.Add(Me.cmdConfigureAndTest)
		Me._SSTab1_TabPage1.Controls.Add(Me.FrmCut)
		Me._SSTab1_TabPage1.Controls.Add(Me.GNumDecalY)
		Me._SSTab1_TabPage1.Controls.Add(Me.GNumDecalX)
		Me._SSTab1_TabPage1.Controls.Add(Me.lblDecalY)
		Me._SSTab1_TabPage1.Controls.Add(Me.lblDecalX)
		Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
		Me._SSTab1_TabPage1.Size = New System.Drawing.Size(552, 255)
		Me._SSTab1_TabPage1.TabIndex = 1
		Me._SSTab1_TabPage1.Text = "Settings"
		'
		'cmdConfigureAndTest
		'
		Me.cmdConfigureAndTest.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
		Me.cmdConfigureAndTest.BackColor = System.Drawing.SystemColors.Control
		Me.cmdConfigureAndTest.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdConfigureAndTest.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdConfigureAndTest.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdConfigureAndTest.Location = New System.Drawing.Point(346, 19)
		Me.cmdConfigureAndTest.Name = "cmdConfigureAndTest"
		Me.cmdConfigureAndTest.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdConfigureAndTest.Size = New System.Drawing.Size(183, 27)
		Me.cmdConfigureAndTest.TabIndex = 27
		Me.cmdConfigureAndTest.Text = "&Configure and test"
		Me.cmdConfigureAndTest.UseVisualStyleBackColor = True
		'
		'FrmCut
		'
		Me.FrmCut.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.FrmCut.BackColor = System.Drawing.SystemColors.Control
		Me.FrmCut.Controls.Add(Me.optAllCut)
		Me.FrmCut.Controls.Add(Me.optGroupCut)
		Me.FrmCut.Controls.Add(Me.optWithoutCut)
		Me.FrmCut.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FrmCut.Location = New System.Drawing.Point(23, 112)
		Me.FrmCut.Name = "FrmCut"
		Me.FrmCut.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FrmCut.Size = New System.Drawing.Size(506, 56)
		Me.FrmCut.TabIndex = 25
		Me.FrmCut.TabStop = False
		Me.FrmCut.Text = "Cut"
		Me.FrmCut.UseCompatibleTextRendering = True
		'
		'optAllCut
		'
		Me.optAllCut.BackColor = System.Drawing.SystemColors.Control
		Me.optAllCut.Cursor = System.Windows.Forms.Cursors.Default
		Me.optAllCut.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optAllCut.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optAllCut.Location = New System.Drawing.Point(296, 21)
		Me.optAllCut.Name = "optAllCut"
		Me.optAllCut.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optAllCut.Size = New System.Drawing.Size(121, 22)
		Me.optAllCut.TabIndex = 16
		Me.optAllCut.TabStop = True
		Me.optAllCut.Text = "Each ticket"
		Me.optAllCut.UseVisualStyleBackColor = False
		'
		'optGroupCut
		'
		Me.optGroupCut.BackColor = System.Drawing.SystemColors.Control
		Me.optGroupCut.Cursor = System.Windows.Forms.Cursors.Default
		Me.optGroupCut.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optGroupCut.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optGroupCut.Location = New System.Drawing.Point(144, 21)
		Me.optGroupCut.Name = "optGroupCut"
		Me.optGroupCut.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optGroupCut.Size = New System.Drawing.Size(145, 22)
		Me.optGroupCut.TabIndex = 15
		Me.optGroupCut.TabStop = True
		Me.optGroupCut.Text = "Batch end"
		Me.optGroupCut.UseVisualStyleBackColor = False
		'
		'optWithoutCut
		'
		Me.optWithoutCut.BackColor = System.Drawing.SystemColors.Control
		Me.optWithoutCut.Cursor = System.Windows.Forms.Cursors.Default
		Me.optWithoutCut.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optWithoutCut.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optWithoutCut.Location = New System.Drawing.Point(20, 21)
		Me.optWithoutCut.Name = "optWithoutCut"
		Me.optWithoutCut.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optWithoutCut.Size = New System.Drawing.Size(113, 22)
		Me.optWithoutCut.TabIndex = 14
		Me.optWithoutCut.TabStop = True
		Me.optWithoutCut.Text = "No"
		Me.optWithoutCut.UseVisualStyleBackColor = False
		'
		'GNumDecalY
		'
		Me.GNumDecalY.BackColor = System.Drawing.SystemColors.Window
		Me.GNumDecalY.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GNumDecalY.FontSize = CShort(10)
		Me.GNumDecalY.GAllowEmpty = False
		Me.GNumDecalY.GEnabled = True
		Me.GNumDecalY.Location = New System.Drawing.Point(168, 61)
		Me.GNumDecalY.Name = "GNumDecalY"
		Me.GNumDecalY.Negative = True
		Me.GNumDecalY.Size = New System.Drawing.Size(57, 23)
		Me.GNumDecalY.TabIndex = 13
		Me.GNumDecalY.ViewFormat = ""
		'
		'GNumDecalX
		'
		Me.GNumDecalX.BackColor = System.Drawing.SystemColors.Window
		Me.GNumDecalX.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GNumDecalX.FontSize = CShort(10)
		Me.GNumDecalX.GAllowEmpty = False
		Me.GNumDecalX.GEnabled = True
		Me.GNumDecalX.Location = New System.Drawing.Point(168, 21)
		Me.GNumDecalX.Name = "GNumDecalX"
		Me.GNumDecalX.Negative = True
		Me.GNumDecalX.Size = New System.Drawing.Size(57, 23)
		Me.GNumDecalX.TabIndex = 11
		Me.GNumDecalX.ViewFormat = ""
		'
		'lblDecalY
		'
		Me.lblDecalY.AutoSize = True
		Me.lblDecalY.BackColor = System.Drawing.SystemColors.Control
		Me.lblDecalY.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDecalY.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDecalY.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDecalY.Location = New System.Drawing.Point(24, 64)
		Me.lblDecalY.Name = "lblDecalY"
		Me.lblDecalY.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDecalY.Size = New System.Drawing.Size(62, 16)
		Me.lblDecalY.TabIndex = 12
		Me.lblDecalY.Text = "Y Offset :"
		'
		'lblDecalX
		'
		Me.lblDecalX.AutoSize = True
		Me.lblDecalX.BackColor = System.Drawing.SystemColors.Control
		Me.lblDecalX.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDecalX.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDecalX.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDecalX.Location = New System.Drawing.Point(24, 24)
		Me.lblDecalX.Name = "lblDecalX"
		Me.lblDecalX.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDecalX.Size = New System.Drawing.Size(67, 16)
		Me.lblDecalX.TabIndex = 10
		Me.lblDecalX.Text = "X Offset : "
		'
		'_SSTab1_TabPage2
		'
		Me._SSTab1_TabPage2.Controls.Add(Me.TDBGrid1)
		Me._SSTab1_TabPage2.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
		Me._SSTab1_TabPage2.Size = New System.Drawing.Size(552, 255)
		Me._SSTab1_TabPage2.TabIndex = 2
		Me._SSTab1_TabPage2.Text = "Paper"
		'
		'TDBGrid1
		'
		Me.TDBGrid1.AllowColMove = False
		Me.TDBGrid1.AllowColSelect = False
		Me.TDBGrid1.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
		Me.TDBGrid1.AllowSort = False
		Me.TDBGrid1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.TDBGrid1.CaptionHeight = 17
		Me.TDBGrid1.ExtendRightColumn = True
		Me.TDBGrid1.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TDBGrid1.GroupByCaption = "Drag a column header here to group by that column"
		Me.TDBGrid1.Images.Add(CType(resources.GetObject("TDBGrid1.Images"), System.Drawing.Image))
		Me.TDBGrid1.Location = New System.Drawing.Point(7, 17)
		Me.TDBGrid1.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
		Me.TDBGrid1.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
		Me.TDBGrid1.Name = "TDBGrid1"
		Me.TDBGrid1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
		Me.TDBGrid1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
		Me.TDBGrid1.PreviewInfo.ZoomFactor = 75.0R
		Me.TDBGrid1.PrintInfo.PageSettings = CType(resources.GetObject("TDBGrid1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
		Me.TDBGrid1.RecordSelectors = False
		Me.TDBGrid1.RowHeight = 15
		Me.TDBGrid1.Size = New System.Drawing.Size(457, 161)
		Me.TDBGrid1.TabIndex = 17
		Me.TDBGrid1.PropBag = resources.GetString("TDBGrid1.PropBag")
		'
		'cmdHelp
		'
		Me.cmdHelp.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdHelp.Location = New System.Drawing.Point(488, 418)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
		Me.cmdHelp.TabIndex = 2
		Me.cmdHelp.Text = "&Help"
		Me.cmdHelp.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(402, 418)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
		Me.cmdCancel.TabIndex = 1
		Me.cmdCancel.Text = "C&ancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'CmdOk
		'
		Me.CmdOk.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
		Me.CmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.CmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdOk.Location = New System.Drawing.Point(316, 418)
		Me.CmdOk.Name = "CmdOk"
		Me.CmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdOk.Size = New System.Drawing.Size(80, 27)
		Me.CmdOk.TabIndex = 0
		Me.CmdOk.Text = "&Ok"
		Me.CmdOk.UseVisualStyleBackColor = True
		'
		'FraId
		'
		Me.FraId.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
		Me.FraId.BackColor = System.Drawing.SystemColors.Control
		Me.FraId.Controls.Add(Me.Picture1)
		Me.FraId.Controls.Add(Me.lblLocal)
		Me.FraId.Controls.Add(Me.lblType)
		Me.FraId.Controls.Add(Me.lblTypeValue)
		Me.FraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FraId.Location = New System.Drawing.Point(8, 0)
		Me.FraId.Name = "FraId"
		Me.FraId.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.FraId.Size = New System.Drawing.Size(560, 59)
		Me.FraId.TabIndex = 18
		Me.FraId.TabStop = False
		Me.FraId.Text = "ID"
		Me.FraId.UseCompatibleTextRendering = True
		'
		'Picture1
		'
		Me.Picture1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
		Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Picture1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
		Me.Picture1.Location = New System.Drawing.Point(522, 17)
		Me.Picture1.Name = "Picture1"
		Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Picture1.Size = New System.Drawing.Size(32, 32)
		Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.Picture1.TabIndex = 26
		Me.Picture1.TabStop = False
		'
		'lblLocal
		'
		Me.lblLocal.AutoSize = True
		Me.lblLocal.BackColor = System.Drawing.SystemColors.Control
		Me.lblLocal.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLocal.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLocal.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLocal.Location = New System.Drawing.Point(467, 25)
		Me.lblLocal.Name = "lblLocal"
		Me.lblLocal.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLocal.Size = New System.Drawing.Size(37, 16)
		Me.lblLocal.TabIndex = 23
		Me.lblLocal.Text = "Local"
		'
		'lblType
		'
		Me.lblType.AutoSize = True
		Me.lblType.BackColor = System.Drawing.SystemColors.Control
		Me.lblType.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblType.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblType.Location = New System.Drawing.Point(12, 25)
		Me.lblType.Name = "lblType"
		Me.lblType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblType.Size = New System.Drawing.Size(45, 16)
		Me.lblType.TabIndex = 21
		Me.lblType.Text = "Type :"
		'
		'lblTypeValue
		'
		Me.lblTypeValue.AutoSize = True
		Me.lblTypeValue.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTypeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTypeValue.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.lblTypeValue.Location = New System.Drawing.Point(63, 25)
		Me.lblTypeValue.Name = "lblTypeValue"
		Me.lblTypeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTypeValue.Size = New System.Drawing.Size(78, 16)
		Me.lblTypeValue.TabIndex = 22
		Me.lblTypeValue.Text = "Type value"
		'
		'lblName
		'
		Me.lblName.AutoSize = True
		Me.lblName.BackColor = System.Drawing.SystemColors.Control
		Me.lblName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblName.Location = New System.Drawing.Point(24, 89)
		Me.lblName.Name = "lblName"
		Me.lblName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblName.Size = New System.Drawing.Size(47, 16)
		Me.lblName.TabIndex = 24
		Me.lblName.Text = "Label :"
		'
		'mdiPrinter
		'
		Me.AcceptButton = Me.CmdOk
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(578, 454)
		Me.Controls.Add(Me.mskName)
		Me.Controls.Add(Me.SSTab1)
		Me.Controls.Add(Me.cmdHelp)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.CmdOk)
		Me.Controls.Add(Me.FraId)
		Me.Controls.Add(Me.lblName)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MinimumSize = New System.Drawing.Size(586, 488)
		Me.Name = "mdiPrinter"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Form1"
		CType(Me.mskName, System.ComponentModel.ISupportInitialize).EndInit()
		Me.SSTab1.ResumeLayout(False)
		Me._SSTab1_TabPage0.ResumeLayout(False)
		Me.fraConnect.ResumeLayout(False)
		Me.fraConnect.PerformLayout()
		Me.fraConnectURL.ResumeLayout(False)
		Me.fraConnectURL.PerformLayout()
		Me.fraConnectUSB.ResumeLayout(False)
		Me.fraConnectUSB.PerformLayout()
		Me.fraUSBManualSelection.ResumeLayout(False)
		Me.fraConnectParallel.ResumeLayout(False)
		Me.fraConnectParallel.PerformLayout()
		Me.fraConnectSerial.ResumeLayout(False)
		Me.fraConnectSerial.PerformLayout()
		Me.fraConnectDisc.ResumeLayout(False)
		Me.fraConnectDisc.PerformLayout()
		Me.fraConnectWinPrinter.ResumeLayout(False)
		Me._SSTab1_TabPage1.ResumeLayout(False)
		Me._SSTab1_TabPage1.PerformLayout()
		Me.FrmCut.ResumeLayout(False)
		CType(Me.GNumDecalY, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GNumDecalX, System.ComponentModel.ISupportInitialize).EndInit()
		Me._SSTab1_TabPage2.ResumeLayout(False)
		CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.FraId.ResumeLayout(False)
		Me.FraId.PerformLayout()
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region
End Class

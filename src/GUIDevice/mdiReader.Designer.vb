Option Strict Off
Option Explicit On
Partial Class mdiReader
#Region "Windows Form Designer generated code "
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiReader))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.FraId = New System.Windows.Forms.GroupBox
        Me.Picture1 = New System.Windows.Forms.PictureBox
        Me.lblCardSupport = New System.Windows.Forms.Label
        Me.lblTypeValue = New System.Windows.Forms.Label
        Me.lblType = New System.Windows.Forms.Label
        Me.SSTab1 = New System.Windows.Forms.TabControl
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage
        Me.fraConnect = New System.Windows.Forms.GroupBox
        Me.fraPrinter = New System.Windows.Forms.Panel
        Me.cmbPrinters = New System.Windows.Forms.ComboBox
        Me.fraSerial = New System.Windows.Forms.Panel
        Me.CmbParity = New System.Windows.Forms.ComboBox
        Me.CmbWordLenght = New System.Windows.Forms.ComboBox
        Me.CmbStopbit = New System.Windows.Forms.ComboBox
        Me.CmbSpeed = New System.Windows.Forms.ComboBox
        Me.CmbPortS = New System.Windows.Forms.ComboBox
        Me.lblSerialPort = New System.Windows.Forms.Label
        Me.lblLongWord = New System.Windows.Forms.Label
        Me.lblStopBit = New System.Windows.Forms.Label
        Me.lblParity = New System.Windows.Forms.Label
        Me.lblSpeed = New System.Windows.Forms.Label
        Me._optConnect_4 = New System.Windows.Forms.RadioButton
        Me._optConnect_3 = New System.Windows.Forms.RadioButton
        Me.fraParallel = New System.Windows.Forms.Panel
        Me.CmbPortP = New System.Windows.Forms.ComboBox
        Me.lblParallelPort = New System.Windows.Forms.Label
        Me._optConnect_2 = New System.Windows.Forms.RadioButton
        Me._optConnect_0 = New System.Windows.Forms.RadioButton
        Me._optConnect_1 = New System.Windows.Forms.RadioButton
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage
        Me.cmdConfigureAndTest = New System.Windows.Forms.Button
        Me.chkSwalling = New System.Windows.Forms.CheckBox
        Me.GNumTimeOut = New GXNumeric.GNumeric
        Me.lblUnit = New System.Windows.Forms.Label
        Me.lblTimeOut = New System.Windows.Forms.Label
        Me.optConnect = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.FraId.SuspendLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        Me.fraConnect.SuspendLayout()
        Me.fraPrinter.SuspendLayout()
        Me.fraSerial.SuspendLayout()
        Me.fraParallel.SuspendLayout()
        Me._SSTab1_TabPage1.SuspendLayout()
        CType(Me.GNumTimeOut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.optConnect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(212, 302)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "cmdOK"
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
        Me.cmdCancel.Location = New System.Drawing.Point(298, 302)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(384, 302)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 2
        Me.cmdHelp.Text = "cmdHelp"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'FraId
        '
        Me.FraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FraId.BackColor = System.Drawing.SystemColors.Control
        Me.FraId.Controls.Add(Me.Picture1)
        Me.FraId.Controls.Add(Me.lblCardSupport)
        Me.FraId.Controls.Add(Me.lblTypeValue)
        Me.FraId.Controls.Add(Me.lblType)
        Me.FraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraId.Location = New System.Drawing.Point(8, 0)
        Me.FraId.Name = "FraId"
        Me.FraId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraId.Size = New System.Drawing.Size(456, 65)
        Me.FraId.TabIndex = 3
        Me.FraId.TabStop = False
        Me.FraId.Text = "Identification"
        Me.FraId.UseCompatibleTextRendering = True
        '
        'Picture1
        '
        Me.Picture1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
        Me.Picture1.Location = New System.Drawing.Point(415, 20)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(32, 32)
        Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Picture1.TabIndex = 9
        Me.Picture1.TabStop = False
        '
        'lblCardSupport
        '
        Me.lblCardSupport.AutoSize = True
        Me.lblCardSupport.BackColor = System.Drawing.SystemColors.Control
        Me.lblCardSupport.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCardSupport.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCardSupport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCardSupport.Location = New System.Drawing.Point(161, 22)
        Me.lblCardSupport.Name = "lblCardSupport"
        Me.lblCardSupport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCardSupport.Size = New System.Drawing.Size(101, 13)
        Me.lblCardSupport.TabIndex = 8
        Me.lblCardSupport.Text = "(Carte magnétique)"
        '
        'lblTypeValue
        '
        Me.lblTypeValue.AutoSize = True
        Me.lblTypeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTypeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTypeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblTypeValue.Location = New System.Drawing.Point(57, 20)
        Me.lblTypeValue.Name = "lblTypeValue"
        Me.lblTypeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTypeValue.Size = New System.Drawing.Size(78, 16)
        Me.lblTypeValue.TabIndex = 7
        Me.lblTypeValue.Text = "Type value"
        '
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.BackColor = System.Drawing.SystemColors.Control
        Me.lblType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblType.Location = New System.Drawing.Point(9, 20)
        Me.lblType.Name = "lblType"
        Me.lblType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblType.Size = New System.Drawing.Size(45, 16)
        Me.lblType.TabIndex = 6
        Me.lblType.Text = "Type :"
        '
        'SSTab1
        '
        Me.SSTab1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 24)
        Me.SSTab1.Location = New System.Drawing.Point(8, 71)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(455, 213)
        Me.SSTab1.TabIndex = 12
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.fraConnect)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 28)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(447, 181)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "1-Communication"
        '
        'fraConnect
        '
        Me.fraConnect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraConnect.BackColor = System.Drawing.SystemColors.Control
        Me.fraConnect.Controls.Add(Me.fraPrinter)
        Me.fraConnect.Controls.Add(Me.fraSerial)
        Me.fraConnect.Controls.Add(Me._optConnect_4)
        Me.fraConnect.Controls.Add(Me._optConnect_3)
        Me.fraConnect.Controls.Add(Me.fraParallel)
        Me.fraConnect.Controls.Add(Me._optConnect_2)
        Me.fraConnect.Controls.Add(Me._optConnect_0)
        Me.fraConnect.Controls.Add(Me._optConnect_1)
        Me.fraConnect.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraConnect.Location = New System.Drawing.Point(8, 4)
        Me.fraConnect.Name = "fraConnect"
        Me.fraConnect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraConnect.Size = New System.Drawing.Size(431, 161)
        Me.fraConnect.TabIndex = 13
        Me.fraConnect.TabStop = False
        Me.fraConnect.Text = "fraConnect"
        Me.fraConnect.UseCompatibleTextRendering = True
        '
        'fraPrinter
        '
        Me.fraPrinter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraPrinter.BackColor = System.Drawing.SystemColors.Control
        Me.fraPrinter.Controls.Add(Me.cmbPrinters)
        Me.fraPrinter.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraPrinter.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraPrinter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraPrinter.Location = New System.Drawing.Point(120, 16)
        Me.fraPrinter.Name = "fraPrinter"
        Me.fraPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraPrinter.Size = New System.Drawing.Size(303, 137)
        Me.fraPrinter.TabIndex = 38
        Me.fraPrinter.Text = "fraPrinter"
        '
        'cmbPrinters
        '
        Me.cmbPrinters.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbPrinters.BackColor = System.Drawing.SystemColors.Window
        Me.cmbPrinters.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbPrinters.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPrinters.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbPrinters.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbPrinters.Location = New System.Drawing.Point(32, 103)
        Me.cmbPrinters.Name = "cmbPrinters"
        Me.cmbPrinters.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbPrinters.Size = New System.Drawing.Size(263, 24)
        Me.cmbPrinters.TabIndex = 39
        '
        'fraSerial
        '
        Me.fraSerial.BackColor = System.Drawing.SystemColors.Control
        Me.fraSerial.Controls.Add(Me.CmbParity)
        Me.fraSerial.Controls.Add(Me.CmbWordLenght)
        Me.fraSerial.Controls.Add(Me.CmbStopbit)
        Me.fraSerial.Controls.Add(Me.CmbSpeed)
        Me.fraSerial.Controls.Add(Me.CmbPortS)
        Me.fraSerial.Controls.Add(Me.lblSerialPort)
        Me.fraSerial.Controls.Add(Me.lblLongWord)
        Me.fraSerial.Controls.Add(Me.lblStopBit)
        Me.fraSerial.Controls.Add(Me.lblParity)
        Me.fraSerial.Controls.Add(Me.lblSpeed)
        Me.fraSerial.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraSerial.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSerial.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSerial.Location = New System.Drawing.Point(120, 16)
        Me.fraSerial.Name = "fraSerial"
        Me.fraSerial.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSerial.Size = New System.Drawing.Size(289, 137)
        Me.fraSerial.TabIndex = 33
        Me.fraSerial.Text = "fraSerial"
        '
        'CmbParity
        '
        Me.CmbParity.BackColor = System.Drawing.SystemColors.Window
        Me.CmbParity.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbParity.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbParity.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbParity.Location = New System.Drawing.Point(136, 80)
        Me.CmbParity.Name = "CmbParity"
        Me.CmbParity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbParity.Size = New System.Drawing.Size(97, 24)
        Me.CmbParity.TabIndex = 22
        '
        'CmbWordLenght
        '
        Me.CmbWordLenght.BackColor = System.Drawing.SystemColors.Window
        Me.CmbWordLenght.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbWordLenght.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbWordLenght.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbWordLenght.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbWordLenght.Location = New System.Drawing.Point(136, 56)
        Me.CmbWordLenght.Name = "CmbWordLenght"
        Me.CmbWordLenght.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbWordLenght.Size = New System.Drawing.Size(97, 24)
        Me.CmbWordLenght.TabIndex = 20
        '
        'CmbStopbit
        '
        Me.CmbStopbit.BackColor = System.Drawing.SystemColors.Window
        Me.CmbStopbit.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbStopbit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbStopbit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbStopbit.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbStopbit.Location = New System.Drawing.Point(136, 104)
        Me.CmbStopbit.Name = "CmbStopbit"
        Me.CmbStopbit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbStopbit.Size = New System.Drawing.Size(97, 24)
        Me.CmbStopbit.TabIndex = 24
        '
        'CmbSpeed
        '
        Me.CmbSpeed.BackColor = System.Drawing.SystemColors.Window
        Me.CmbSpeed.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbSpeed.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbSpeed.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbSpeed.Location = New System.Drawing.Point(136, 32)
        Me.CmbSpeed.Name = "CmbSpeed"
        Me.CmbSpeed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbSpeed.Size = New System.Drawing.Size(97, 24)
        Me.CmbSpeed.TabIndex = 18
        '
        'CmbPortS
        '
        Me.CmbPortS.BackColor = System.Drawing.SystemColors.Window
        Me.CmbPortS.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbPortS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbPortS.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbPortS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbPortS.Location = New System.Drawing.Point(136, 8)
        Me.CmbPortS.Name = "CmbPortS"
        Me.CmbPortS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbPortS.Size = New System.Drawing.Size(97, 24)
        Me.CmbPortS.TabIndex = 16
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
        Me.lblSerialPort.TabIndex = 15
        Me.lblSerialPort.Text = "SerialPort :"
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
        Me.lblLongWord.TabIndex = 19
        Me.lblLongWord.Text = "WordLength"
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
        Me.lblStopBit.TabIndex = 23
        Me.lblStopBit.Text = "StopBit"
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
        Me.lblParity.TabIndex = 21
        Me.lblParity.Text = "Parity"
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
        Me.lblSpeed.TabIndex = 17
        Me.lblSpeed.Text = "Speed"
        '
        '_optConnect_4
        '
        Me._optConnect_4.BackColor = System.Drawing.SystemColors.Control
        Me._optConnect_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._optConnect_4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optConnect_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optConnect.SetIndex(Me._optConnect_4, CType(4, Short))
        Me._optConnect_4.Location = New System.Drawing.Point(16, 120)
        Me._optConnect_4.Name = "_optConnect_4"
        Me._optConnect_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optConnect_4.Size = New System.Drawing.Size(97, 19)
        Me._optConnect_4.TabIndex = 37
        Me._optConnect_4.TabStop = True
        Me._optConnect_4.Text = "Printer"
        Me._optConnect_4.UseVisualStyleBackColor = False
        '
        '_optConnect_3
        '
        Me._optConnect_3.BackColor = System.Drawing.SystemColors.Control
        Me._optConnect_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._optConnect_3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optConnect_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optConnect.SetIndex(Me._optConnect_3, CType(3, Short))
        Me._optConnect_3.Location = New System.Drawing.Point(16, 96)
        Me._optConnect_3.Name = "_optConnect_3"
        Me._optConnect_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optConnect_3.Size = New System.Drawing.Size(97, 19)
        Me._optConnect_3.TabIndex = 36
        Me._optConnect_3.TabStop = True
        Me._optConnect_3.Text = "Disk"
        Me._optConnect_3.UseVisualStyleBackColor = False
        '
        'fraParallel
        '
        Me.fraParallel.BackColor = System.Drawing.SystemColors.Control
        Me.fraParallel.Controls.Add(Me.CmbPortP)
        Me.fraParallel.Controls.Add(Me.lblParallelPort)
        Me.fraParallel.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraParallel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraParallel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraParallel.Location = New System.Drawing.Point(120, 16)
        Me.fraParallel.Name = "fraParallel"
        Me.fraParallel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraParallel.Size = New System.Drawing.Size(289, 137)
        Me.fraParallel.TabIndex = 34
        Me.fraParallel.Text = "fraParallel"
        '
        'CmbPortP
        '
        Me.CmbPortP.BackColor = System.Drawing.SystemColors.Window
        Me.CmbPortP.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbPortP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbPortP.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbPortP.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbPortP.Location = New System.Drawing.Point(136, 32)
        Me.CmbPortP.Name = "CmbPortP"
        Me.CmbPortP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbPortP.Size = New System.Drawing.Size(97, 24)
        Me.CmbPortP.TabIndex = 27
        '
        'lblParallelPort
        '
        Me.lblParallelPort.AutoSize = True
        Me.lblParallelPort.BackColor = System.Drawing.SystemColors.Control
        Me.lblParallelPort.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblParallelPort.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblParallelPort.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblParallelPort.Location = New System.Drawing.Point(8, 32)
        Me.lblParallelPort.Name = "lblParallelPort"
        Me.lblParallelPort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblParallelPort.Size = New System.Drawing.Size(82, 16)
        Me.lblParallelPort.TabIndex = 26
        Me.lblParallelPort.Text = "ParallelPort :"
        '
        '_optConnect_2
        '
        Me._optConnect_2.BackColor = System.Drawing.SystemColors.Control
        Me._optConnect_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optConnect_2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optConnect_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optConnect.SetIndex(Me._optConnect_2, CType(2, Short))
        Me._optConnect_2.Location = New System.Drawing.Point(16, 72)
        Me._optConnect_2.Name = "_optConnect_2"
        Me._optConnect_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optConnect_2.Size = New System.Drawing.Size(97, 19)
        Me._optConnect_2.TabIndex = 35
        Me._optConnect_2.TabStop = True
        Me._optConnect_2.Text = "Keyboard"
        Me._optConnect_2.UseVisualStyleBackColor = False
        '
        '_optConnect_0
        '
        Me._optConnect_0.BackColor = System.Drawing.SystemColors.Control
        Me._optConnect_0.Checked = True
        Me._optConnect_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optConnect_0.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optConnect_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optConnect.SetIndex(Me._optConnect_0, CType(0, Short))
        Me._optConnect_0.Location = New System.Drawing.Point(16, 24)
        Me._optConnect_0.Name = "_optConnect_0"
        Me._optConnect_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optConnect_0.Size = New System.Drawing.Size(97, 17)
        Me._optConnect_0.TabIndex = 14
        Me._optConnect_0.TabStop = True
        Me._optConnect_0.Text = "Serial"
        Me._optConnect_0.UseVisualStyleBackColor = False
        '
        '_optConnect_1
        '
        Me._optConnect_1.BackColor = System.Drawing.SystemColors.Control
        Me._optConnect_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optConnect_1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optConnect_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optConnect.SetIndex(Me._optConnect_1, CType(1, Short))
        Me._optConnect_1.Location = New System.Drawing.Point(16, 48)
        Me._optConnect_1.Name = "_optConnect_1"
        Me._optConnect_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optConnect_1.Size = New System.Drawing.Size(97, 19)
        Me._optConnect_1.TabIndex = 25
        Me._optConnect_1.TabStop = True
        Me._optConnect_1.Text = "Parallel"
        Me._optConnect_1.UseVisualStyleBackColor = False
        '
        '_SSTab1_TabPage1
        '
        Me._SSTab1_TabPage1.Controls.Add(Me.cmdConfigureAndTest)
        Me._SSTab1_TabPage1.Controls.Add(Me.chkSwalling)
        Me._SSTab1_TabPage1.Controls.Add(Me.GNumTimeOut)
        Me._SSTab1_TabPage1.Controls.Add(Me.lblUnit)
        Me._SSTab1_TabPage1.Controls.Add(Me.lblTimeOut)
        Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 28)
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        Me._SSTab1_TabPage1.Size = New System.Drawing.Size(425, 178)
        Me._SSTab1_TabPage1.TabIndex = 1
        Me._SSTab1_TabPage1.Text = "2-Parameter"
        '
        'cmdConfigureAndTest
        '
        Me.cmdConfigureAndTest.BackColor = System.Drawing.SystemColors.Control
        Me.cmdConfigureAndTest.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdConfigureAndTest.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConfigureAndTest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdConfigureAndTest.Location = New System.Drawing.Point(24, 120)
        Me.cmdConfigureAndTest.Name = "cmdConfigureAndTest"
        Me.cmdConfigureAndTest.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdConfigureAndTest.Size = New System.Drawing.Size(160, 27)
        Me.cmdConfigureAndTest.TabIndex = 32
        Me.cmdConfigureAndTest.Text = "&Configure and test"
        Me.cmdConfigureAndTest.UseVisualStyleBackColor = True
        '
        'chkSwalling
        '
        Me.chkSwalling.BackColor = System.Drawing.SystemColors.Control
        Me.chkSwalling.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSwalling.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSwalling.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSwalling.Location = New System.Drawing.Point(24, 22)
        Me.chkSwalling.Name = "chkSwalling"
        Me.chkSwalling.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSwalling.Size = New System.Drawing.Size(231, 25)
        Me.chkSwalling.TabIndex = 28
        Me.chkSwalling.Text = "&Avalement d'une carte PéRIMéE"
        Me.chkSwalling.UseVisualStyleBackColor = False
        '
        'GNumTimeOut
        '
        Me.GNumTimeOut.BackColor = System.Drawing.SystemColors.Window
        Me.GNumTimeOut.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GNumTimeOut.FontSize = CType(10, Short)
        Me.GNumTimeOut.GAllowEmpty = False
        Me.GNumTimeOut.GEnabled = True
        Me.GNumTimeOut.Location = New System.Drawing.Point(195, 53)
        Me.GNumTimeOut.Name = "GNumTimeOut"
        Me.GNumTimeOut.Negative = False
        Me.GNumTimeOut.Size = New System.Drawing.Size(81, 23)
        Me.GNumTimeOut.TabIndex = 30
        Me.GNumTimeOut.ViewFormat = ""
        '
        'lblUnit
        '
        Me.lblUnit.AutoSize = True
        Me.lblUnit.BackColor = System.Drawing.SystemColors.Control
        Me.lblUnit.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUnit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUnit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUnit.Location = New System.Drawing.Point(299, 56)
        Me.lblUnit.Name = "lblUnit"
        Me.lblUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUnit.Size = New System.Drawing.Size(64, 16)
        Me.lblUnit.TabIndex = 31
        Me.lblUnit.Text = "second(s)"
        '
        'lblTimeOut
        '
        Me.lblTimeOut.AutoSize = True
        Me.lblTimeOut.BackColor = System.Drawing.SystemColors.Control
        Me.lblTimeOut.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTimeOut.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimeOut.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTimeOut.Location = New System.Drawing.Point(21, 56)
        Me.lblTimeOut.Name = "lblTimeOut"
        Me.lblTimeOut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTimeOut.Size = New System.Drawing.Size(146, 16)
        Me.lblTimeOut.TabIndex = 29
        Me.lblTimeOut.Text = "Maximum waiting time :"
        '
        'mdiReader
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(472, 348)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.FraId)
        Me.Controls.Add(Me.SSTab1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MinimumSize = New System.Drawing.Size(488, 386)
        Me.Name = "mdiReader"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "mdiReader"
        Me.FraId.ResumeLayout(false)
        Me.FraId.PerformLayout
        CType(Me.Picture1,System.ComponentModel.ISupportInitialize).EndInit
        Me.SSTab1.ResumeLayout(false)
        Me._SSTab1_TabPage0.ResumeLayout(false)
        Me.fraConnect.ResumeLayout(false)
        Me.fraPrinter.ResumeLayout(false)
        Me.fraSerial.ResumeLayout(false)
        Me.fraSerial.PerformLayout
        Me.fraParallel.ResumeLayout(false)
        Me.fraParallel.PerformLayout
        Me._SSTab1_TabPage1.ResumeLayout(false)
        Me._SSTab1_TabPage1.PerformLayout
        CType(Me.GNumTimeOut,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.optConnect,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents lblCardSupport As System.Windows.Forms.Label
    Public WithEvents lblTypeValue As System.Windows.Forms.Label
    Public WithEvents lblType As System.Windows.Forms.Label
    Public WithEvents FraId As System.Windows.Forms.GroupBox
    Public WithEvents cmbPrinters As System.Windows.Forms.ComboBox
    Public WithEvents fraPrinter As System.Windows.Forms.Panel
    Public WithEvents CmbParity As System.Windows.Forms.ComboBox
    Public WithEvents CmbWordLenght As System.Windows.Forms.ComboBox
    Public WithEvents CmbStopbit As System.Windows.Forms.ComboBox
    Public WithEvents CmbSpeed As System.Windows.Forms.ComboBox
    Public WithEvents CmbPortS As System.Windows.Forms.ComboBox
    Public WithEvents lblSerialPort As System.Windows.Forms.Label
    Public WithEvents lblLongWord As System.Windows.Forms.Label
    Public WithEvents lblStopBit As System.Windows.Forms.Label
    Public WithEvents lblParity As System.Windows.Forms.Label
    Public WithEvents lblSpeed As System.Windows.Forms.Label
    Public WithEvents fraSerial As System.Windows.Forms.Panel
    Public WithEvents _optConnect_4 As System.Windows.Forms.RadioButton
    Public WithEvents _optConnect_3 As System.Windows.Forms.RadioButton
    Public WithEvents CmbPortP As System.Windows.Forms.ComboBox
    Public WithEvents lblParallelPort As System.Windows.Forms.Label
    Public WithEvents fraParallel As System.Windows.Forms.Panel
    Public WithEvents _optConnect_2 As System.Windows.Forms.RadioButton
    Public WithEvents _optConnect_0 As System.Windows.Forms.RadioButton
    Public WithEvents _optConnect_1 As System.Windows.Forms.RadioButton
    Public WithEvents fraConnect As System.Windows.Forms.GroupBox
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents cmdConfigureAndTest As System.Windows.Forms.Button
    Public WithEvents chkSwalling As System.Windows.Forms.CheckBox
    Public WithEvents GNumTimeOut As GXNumeric.GNumeric
    Public WithEvents lblUnit As System.Windows.Forms.Label
    Public WithEvents lblTimeOut As System.Windows.Forms.Label
    Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents SSTab1 As System.Windows.Forms.TabControl
    Public WithEvents optConnect As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
#End Region
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtDisplay = New System.Windows.Forms.TextBox()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.cmdTestComm = New System.Windows.Forms.Button()
        Me.grpSettings = New System.Windows.Forms.GroupBox()
        Me.updReceiver = New System.Windows.Forms.NumericUpDown()
        Me.updIssuer = New System.Windows.Forms.NumericUpDown()
        Me.updPort = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtIpAddress = New System.Windows.Forms.TextBox()
        Me.cmdIsAlive = New System.Windows.Forms.Button()
        Me.cmdSendRequest = New System.Windows.Forms.Button()
        Me.lblSerialNumber = New System.Windows.Forms.Label()
        Me.txtSerialNumber = New System.Windows.Forms.TextBox()
        Me.cmdReadKC = New System.Windows.Forms.Button()
        Me.cmdGetPermissions = New System.Windows.Forms.Button()
        Me.lblChipId = New System.Windows.Forms.Label()
        Me.txtChipId = New System.Windows.Forms.TextBox()
        Me.cboPermissionStatus = New System.Windows.Forms.ComboBox()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.optKDDuo = New System.Windows.Forms.RadioButton()
        Me.optCo370TX = New System.Windows.Forms.RadioButton()
        Me.optCoUnlimited = New System.Windows.Forms.RadioButton()
        Me.cmdInquiryTransaction = New System.Windows.Forms.Button()
        Me.spltDisplay = New System.Windows.Forms.SplitContainer()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.chkInquiryTransactionErroneous = New System.Windows.Forms.CheckBox()
        Me.chkInquiryTransactionWithDetail = New System.Windows.Forms.CheckBox()
        Me.cmdInquiryCounter = New System.Windows.Forms.Button()
        Me.chkWithUserCounter = New System.Windows.Forms.CheckBox()
        Me.grpSettings.SuspendLayout()
        CType(Me.updReceiver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.updIssuer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.updPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupBox1.SuspendLayout()
        Me.spltDisplay.Panel1.SuspendLayout()
        Me.spltDisplay.Panel2.SuspendLayout()
        Me.spltDisplay.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtDisplay
        '
        Me.txtDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDisplay.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDisplay.Location = New System.Drawing.Point(0, 0)
        Me.txtDisplay.Multiline = True
        Me.txtDisplay.Name = "txtDisplay"
        Me.txtDisplay.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtDisplay.Size = New System.Drawing.Size(872, 116)
        Me.txtDisplay.TabIndex = 2
        '
        'cmdClear
        '
        Me.cmdClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClear.Location = New System.Drawing.Point(808, 223)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(72, 26)
        Me.cmdClear.TabIndex = 3
        Me.cmdClear.Text = "Clear"
        '
        'cmdTestComm
        '
        Me.cmdTestComm.Location = New System.Drawing.Point(279, 42)
        Me.cmdTestComm.Name = "cmdTestComm"
        Me.cmdTestComm.Size = New System.Drawing.Size(118, 26)
        Me.cmdTestComm.TabIndex = 4
        Me.cmdTestComm.Text = "Test Communication"
        '
        'grpSettings
        '
        Me.grpSettings.Controls.Add(Me.updReceiver)
        Me.grpSettings.Controls.Add(Me.updIssuer)
        Me.grpSettings.Controls.Add(Me.updPort)
        Me.grpSettings.Controls.Add(Me.Label5)
        Me.grpSettings.Controls.Add(Me.Label4)
        Me.grpSettings.Controls.Add(Me.Label3)
        Me.grpSettings.Controls.Add(Me.Label2)
        Me.grpSettings.Controls.Add(Me.txtIpAddress)
        Me.grpSettings.Controls.Add(Me.cmdIsAlive)
        Me.grpSettings.Controls.Add(Me.cmdTestComm)
        Me.grpSettings.Controls.Add(Me.cmdSendRequest)
        Me.grpSettings.Location = New System.Drawing.Point(12, 4)
        Me.grpSettings.Name = "grpSettings"
        Me.grpSettings.Size = New System.Drawing.Size(403, 129)
        Me.grpSettings.TabIndex = 6
        Me.grpSettings.TabStop = False
        Me.grpSettings.Text = "Handshake Server Settings"
        '
        'updReceiver
        '
        Me.updReceiver.Location = New System.Drawing.Point(106, 94)
        Me.updReceiver.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.updReceiver.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.updReceiver.Name = "updReceiver"
        Me.updReceiver.Size = New System.Drawing.Size(56, 20)
        Me.updReceiver.TabIndex = 27
        Me.updReceiver.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'updIssuer
        '
        Me.updIssuer.Location = New System.Drawing.Point(106, 68)
        Me.updIssuer.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.updIssuer.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.updIssuer.Name = "updIssuer"
        Me.updIssuer.Size = New System.Drawing.Size(56, 20)
        Me.updIssuer.TabIndex = 26
        Me.updIssuer.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'updPort
        '
        Me.updPort.Location = New System.Drawing.Point(106, 42)
        Me.updPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.updPort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.updPort.Name = "updPort"
        Me.updPort.Size = New System.Drawing.Size(56, 20)
        Me.updPort.TabIndex = 25
        Me.updPort.Value = New Decimal(New Integer() {5200, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 96)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 13)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "Receiver:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 73)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 13)
        Me.Label4.TabIndex = 23
        Me.Label4.Text = "Issuer :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 47)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Port:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Server:"
        '
        'txtIpAddress
        '
        Me.txtIpAddress.Location = New System.Drawing.Point(106, 16)
        Me.txtIpAddress.Name = "txtIpAddress"
        Me.txtIpAddress.Size = New System.Drawing.Size(142, 20)
        Me.txtIpAddress.TabIndex = 2
        '
        'cmdIsAlive
        '
        Me.cmdIsAlive.Location = New System.Drawing.Point(279, 10)
        Me.cmdIsAlive.Name = "cmdIsAlive"
        Me.cmdIsAlive.Size = New System.Drawing.Size(118, 26)
        Me.cmdIsAlive.TabIndex = 22
        Me.cmdIsAlive.Text = "Is Alive"
        '
        'cmdSendRequest
        '
        Me.cmdSendRequest.Location = New System.Drawing.Point(279, 74)
        Me.cmdSendRequest.Name = "cmdSendRequest"
        Me.cmdSendRequest.Size = New System.Drawing.Size(118, 26)
        Me.cmdSendRequest.TabIndex = 11
        Me.cmdSendRequest.Text = "SendRequest"
        Me.cmdSendRequest.UseVisualStyleBackColor = True
        '
        'lblSerialNumber
        '
        Me.lblSerialNumber.AutoSize = True
        Me.lblSerialNumber.Location = New System.Drawing.Point(12, 171)
        Me.lblSerialNumber.Name = "lblSerialNumber"
        Me.lblSerialNumber.Size = New System.Drawing.Size(33, 13)
        Me.lblSerialNumber.TabIndex = 7
        Me.lblSerialNumber.Text = "UTID"
        '
        'txtSerialNumber
        '
        Me.txtSerialNumber.Location = New System.Drawing.Point(105, 167)
        Me.txtSerialNumber.Name = "txtSerialNumber"
        Me.txtSerialNumber.Size = New System.Drawing.Size(196, 20)
        Me.txtSerialNumber.TabIndex = 8
        '
        'cmdReadKC
        '
        Me.cmdReadKC.Location = New System.Drawing.Point(122, 14)
        Me.cmdReadKC.Name = "cmdReadKC"
        Me.cmdReadKC.Size = New System.Drawing.Size(73, 26)
        Me.cmdReadKC.TabIndex = 9
        Me.cmdReadKC.Text = "Read KC"
        '
        'cmdGetPermissions
        '
        Me.cmdGetPermissions.Location = New System.Drawing.Point(8, 202)
        Me.cmdGetPermissions.Name = "cmdGetPermissions"
        Me.cmdGetPermissions.Size = New System.Drawing.Size(112, 45)
        Me.cmdGetPermissions.TabIndex = 10
        Me.cmdGetPermissions.Text = "GetPermissions"
        '
        'lblChipId
        '
        Me.lblChipId.AutoSize = True
        Me.lblChipId.Location = New System.Drawing.Point(12, 139)
        Me.lblChipId.Name = "lblChipId"
        Me.lblChipId.Size = New System.Drawing.Size(40, 13)
        Me.lblChipId.TabIndex = 18
        Me.lblChipId.Text = "Chip Id"
        '
        'txtChipId
        '
        Me.txtChipId.Location = New System.Drawing.Point(105, 139)
        Me.txtChipId.Name = "txtChipId"
        Me.txtChipId.Size = New System.Drawing.Size(44, 20)
        Me.txtChipId.TabIndex = 19
        '
        'cboPermissionStatus
        '
        Me.cboPermissionStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPermissionStatus.FormattingEnabled = True
        Me.cboPermissionStatus.Location = New System.Drawing.Point(126, 202)
        Me.cboPermissionStatus.Name = "cboPermissionStatus"
        Me.cboPermissionStatus.Size = New System.Drawing.Size(98, 21)
        Me.cboPermissionStatus.TabIndex = 20
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.optKDDuo)
        Me.groupBox1.Controls.Add(Me.optCo370TX)
        Me.groupBox1.Controls.Add(Me.optCoUnlimited)
        Me.groupBox1.Controls.Add(Me.cmdReadKC)
        Me.groupBox1.Location = New System.Drawing.Point(460, 12)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(201, 92)
        Me.groupBox1.TabIndex = 23
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "Coding Unit"
        '
        'optKDDuo
        '
        Me.optKDDuo.AutoSize = True
        Me.optKDDuo.Location = New System.Drawing.Point(6, 65)
        Me.optKDDuo.Name = "optKDDuo"
        Me.optKDDuo.Size = New System.Drawing.Size(63, 17)
        Me.optKDDuo.TabIndex = 19
        Me.optKDDuo.Text = "KD Duo"
        Me.optKDDuo.UseVisualStyleBackColor = True
        '
        'optCo370TX
        '
        Me.optCo370TX.AutoSize = True
        Me.optCo370TX.Location = New System.Drawing.Point(6, 42)
        Me.optCo370TX.Name = "optCo370TX"
        Me.optCo370TX.Size = New System.Drawing.Size(70, 17)
        Me.optCo370TX.TabIndex = 18
        Me.optCo370TX.Text = "Co370TX"
        Me.optCo370TX.UseVisualStyleBackColor = True
        '
        'optCoUnlimited
        '
        Me.optCoUnlimited.AutoSize = True
        Me.optCoUnlimited.Location = New System.Drawing.Point(6, 19)
        Me.optCoUnlimited.Name = "optCoUnlimited"
        Me.optCoUnlimited.Size = New System.Drawing.Size(99, 17)
        Me.optCoUnlimited.TabIndex = 17
        Me.optCoUnlimited.Text = "Coder Unlimited"
        Me.optCoUnlimited.UseVisualStyleBackColor = True
        '
        'cmdInquiryTransaction
        '
        Me.cmdInquiryTransaction.Location = New System.Drawing.Point(273, 202)
        Me.cmdInquiryTransaction.Name = "cmdInquiryTransaction"
        Me.cmdInquiryTransaction.Size = New System.Drawing.Size(112, 45)
        Me.cmdInquiryTransaction.TabIndex = 25
        Me.cmdInquiryTransaction.Text = "Inquiry Transactions"
        Me.cmdInquiryTransaction.UseVisualStyleBackColor = True
        '
        'spltDisplay
        '
        Me.spltDisplay.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.spltDisplay.Location = New System.Drawing.Point(8, 255)
        Me.spltDisplay.Name = "spltDisplay"
        Me.spltDisplay.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spltDisplay.Panel1
        '
        Me.spltDisplay.Panel1.Controls.Add(Me.txtDisplay)
        '
        'spltDisplay.Panel2
        '
        Me.spltDisplay.Panel2.Controls.Add(Me.WebBrowser1)
        Me.spltDisplay.Size = New System.Drawing.Size(872, 345)
        Me.spltDisplay.SplitterDistance = 116
        Me.spltDisplay.TabIndex = 26
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(872, 225)
        Me.WebBrowser1.TabIndex = 0
        '
        'chkInquiryTransactionErroneous
        '
        Me.chkInquiryTransactionErroneous.AutoSize = True
        Me.chkInquiryTransactionErroneous.Location = New System.Drawing.Point(391, 206)
        Me.chkInquiryTransactionErroneous.Name = "chkInquiryTransactionErroneous"
        Me.chkInquiryTransactionErroneous.Size = New System.Drawing.Size(99, 17)
        Me.chkInquiryTransactionErroneous.TabIndex = 27
        Me.chkInquiryTransactionErroneous.Text = "With Erroneous"
        Me.chkInquiryTransactionErroneous.UseVisualStyleBackColor = True
        '
        'chkInquiryTransactionWithDetail
        '
        Me.chkInquiryTransactionWithDetail.AutoSize = True
        Me.chkInquiryTransactionWithDetail.Location = New System.Drawing.Point(391, 229)
        Me.chkInquiryTransactionWithDetail.Name = "chkInquiryTransactionWithDetail"
        Me.chkInquiryTransactionWithDetail.Size = New System.Drawing.Size(81, 17)
        Me.chkInquiryTransactionWithDetail.TabIndex = 28
        Me.chkInquiryTransactionWithDetail.Text = "With details"
        Me.chkInquiryTransactionWithDetail.UseVisualStyleBackColor = True
        '
        'cmdInquiryCounter
        '
        Me.cmdInquiryCounter.Location = New System.Drawing.Point(528, 202)
        Me.cmdInquiryCounter.Name = "cmdInquiryCounter"
        Me.cmdInquiryCounter.Size = New System.Drawing.Size(112, 45)
        Me.cmdInquiryCounter.TabIndex = 29
        Me.cmdInquiryCounter.Text = "Inquiry Counters"
        Me.cmdInquiryCounter.UseVisualStyleBackColor = True
        '
        'chkWithUserCounter
        '
        Me.chkWithUserCounter.AutoSize = True
        Me.chkWithUserCounter.Location = New System.Drawing.Point(646, 202)
        Me.chkWithUserCounter.Name = "chkWithUserCounter"
        Me.chkWithUserCounter.Size = New System.Drawing.Size(113, 17)
        Me.chkWithUserCounter.TabIndex = 30
        Me.chkWithUserCounter.Text = "With User Counter"
        Me.chkWithUserCounter.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(892, 600)
        Me.Controls.Add(Me.chkWithUserCounter)
        Me.Controls.Add(Me.cmdInquiryCounter)
        Me.Controls.Add(Me.chkInquiryTransactionWithDetail)
        Me.Controls.Add(Me.chkInquiryTransactionErroneous)
        Me.Controls.Add(Me.spltDisplay)
        Me.Controls.Add(Me.cmdInquiryTransaction)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.cboPermissionStatus)
        Me.Controls.Add(Me.txtChipId)
        Me.Controls.Add(Me.lblChipId)
        Me.Controls.Add(Me.cmdGetPermissions)
        Me.Controls.Add(Me.txtSerialNumber)
        Me.Controls.Add(Me.lblSerialNumber)
        Me.Controls.Add(Me.grpSettings)
        Me.Controls.Add(Me.cmdClear)
        Me.Name = "frmMain"
        Me.Text = "Test Handshake"
        Me.grpSettings.ResumeLayout(False)
        Me.grpSettings.PerformLayout()
        CType(Me.updReceiver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.updIssuer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.updPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.spltDisplay.Panel1.ResumeLayout(False)
        Me.spltDisplay.Panel1.PerformLayout()
        Me.spltDisplay.Panel2.ResumeLayout(False)
        Me.spltDisplay.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtDisplay As System.Windows.Forms.TextBox
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdTestComm As System.Windows.Forms.Button
    Friend WithEvents grpSettings As System.Windows.Forms.GroupBox
    Friend WithEvents lblSerialNumber As System.Windows.Forms.Label
    Friend WithEvents txtSerialNumber As System.Windows.Forms.TextBox
    Friend WithEvents cmdReadKC As System.Windows.Forms.Button
    Friend WithEvents cmdSendRequest As System.Windows.Forms.Button
    Friend WithEvents txtIpAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblChipId As System.Windows.Forms.Label
    Friend WithEvents txtChipId As System.Windows.Forms.TextBox
    Friend WithEvents cboPermissionStatus As System.Windows.Forms.ComboBox
    Friend WithEvents cmdIsAlive As System.Windows.Forms.Button
    Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents optKDDuo As System.Windows.Forms.RadioButton
    Private WithEvents optCo370TX As System.Windows.Forms.RadioButton
    Private WithEvents optCoUnlimited As System.Windows.Forms.RadioButton
    Friend WithEvents cmdInquiryTransaction As System.Windows.Forms.Button
    Friend WithEvents spltDisplay As System.Windows.Forms.SplitContainer
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents chkInquiryTransactionErroneous As System.Windows.Forms.CheckBox
    Friend WithEvents chkInquiryTransactionWithDetail As System.Windows.Forms.CheckBox
    Friend WithEvents cmdInquiryCounter As System.Windows.Forms.Button
    Friend WithEvents chkWithUserCounter As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents updReceiver As System.Windows.Forms.NumericUpDown
    Friend WithEvents updIssuer As System.Windows.Forms.NumericUpDown
    Friend WithEvents updPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmdGetPermissions As System.Windows.Forms.Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mdiStandardContract
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		MdiParent = GGlobal.mdiMainForm
		GGlobal.mdiMainForm.Show()
		Form_Initialize_Renamed()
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
	Public WithEvents lstPGCustomer As System.Windows.Forms.CheckedListBox
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents lstPG As System.Windows.Forms.ListBox
    Public WithEvents cmdDeletePG As System.Windows.Forms.Button
    Public WithEvents cmdAddPG As System.Windows.Forms.Button
    Public WithEvents lblPGCustomer As System.Windows.Forms.Label
    Public WithEvents lblPG As System.Windows.Forms.Label
    Public WithEvents fraSale As System.Windows.Forms.GroupBox
    Public WithEvents picPT As System.Windows.Forms.PictureBox
    Public WithEvents mskCode As GXMask.GMask
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents lblCodevalue As System.Windows.Forms.Label
    Public WithEvents fraId As System.Windows.Forms.GroupBox
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents mskLabel As GXMask.GMask
    Public WithEvents lblCompanyCode As System.Windows.Forms.Label
    Public WithEvents lblCompanyCodeValue As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents lblLabel As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiStandardContract))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraSale = New System.Windows.Forms.GroupBox()
        Me.lstPGCustomer = New System.Windows.Forms.CheckedListBox()
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.lstPG = New System.Windows.Forms.ListBox()
        Me.cmdDeletePG = New System.Windows.Forms.Button()
        Me.cmdAddPG = New System.Windows.Forms.Button()
        Me.lblPGCustomer = New System.Windows.Forms.Label()
        Me.lblPG = New System.Windows.Forms.Label()
        Me.fraId = New System.Windows.Forms.GroupBox()
        Me.lblCompanyCodeValue = New System.Windows.Forms.Label()
        Me.lblCompanyCode = New System.Windows.Forms.Label()
        Me.picPT = New System.Windows.Forms.PictureBox()
        Me.mskCode = New GXMask.GMask()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.lblCodevalue = New System.Windows.Forms.Label()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.mskLabel = New GXMask.GMask()
        Me.lblLabel = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.fraSale.SuspendLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraId.SuspendLayout()
        CType(Me.picPT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraSale
        '
        Me.fraSale.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraSale.BackColor = System.Drawing.SystemColors.Control
        Me.fraSale.Controls.Add(Me.TableLayoutPanel1)
        Me.fraSale.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSale.Location = New System.Drawing.Point(8, 105)
        Me.fraSale.Name = "fraSale"
        Me.fraSale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSale.Size = New System.Drawing.Size(705, 300)
        Me.fraSale.TabIndex = 4
        Me.fraSale.TabStop = False
        Me.fraSale.Text = "fraSale"
        Me.fraSale.UseCompatibleTextRendering = True
        '
        'lstPGCustomer
        '
        Me.lstPGCustomer.BackColor = System.Drawing.SystemColors.Window
        Me.lstPGCustomer.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstPGCustomer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstPGCustomer.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstPGCustomer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstPGCustomer.IntegralHeight = False
        Me.lstPGCustomer.Items.AddRange(New Object() {"lstPGCustomer"})
        Me.lstPGCustomer.Location = New System.Drawing.Point(376, 25)
        Me.lstPGCustomer.Name = "lstPGCustomer"
        Me.lstPGCustomer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstPGCustomer.Size = New System.Drawing.Size(314, 244)
        Me.lstPGCustomer.Sorted = True
        Me.lstPGCustomer.TabIndex = 5
        '
        'Picture1
        '
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
        Me.Picture1.Location = New System.Drawing.Point(0, 0)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(16, 16)
        Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Picture1.TabIndex = 14
        Me.Picture1.TabStop = False
        '
        'lstPG
        '
        Me.lstPG.BackColor = System.Drawing.SystemColors.Window
        Me.lstPG.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstPG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstPG.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstPG.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstPG.IntegralHeight = False
        Me.lstPG.ItemHeight = 16
        Me.lstPG.Location = New System.Drawing.Point(3, 25)
        Me.lstPG.Name = "lstPG"
        Me.lstPG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstPG.Size = New System.Drawing.Size(313, 244)
        Me.lstPG.Sorted = True
        Me.lstPG.TabIndex = 1
        '
        'cmdDeletePG
        '
        Me.cmdDeletePG.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdDeletePG.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDeletePG.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDeletePG.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeletePG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDeletePG.Location = New System.Drawing.Point(5, 125)
        Me.cmdDeletePG.Name = "cmdDeletePG"
        Me.cmdDeletePG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDeletePG.Size = New System.Drawing.Size(37, 29)
        Me.cmdDeletePG.TabIndex = 3
        Me.cmdDeletePG.Text = "<"
        Me.cmdDeletePG.UseVisualStyleBackColor = True
        '
        'cmdAddPG
        '
        Me.cmdAddPG.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdAddPG.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddPG.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddPG.Enabled = False
        Me.cmdAddPG.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddPG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddPG.Location = New System.Drawing.Point(5, 90)
        Me.cmdAddPG.Name = "cmdAddPG"
        Me.cmdAddPG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddPG.Size = New System.Drawing.Size(37, 29)
        Me.cmdAddPG.TabIndex = 2
        Me.cmdAddPG.Text = ">"
        Me.cmdAddPG.UseVisualStyleBackColor = True
        '
        'lblPGCustomer
        '
        Me.lblPGCustomer.AutoSize = True
        Me.lblPGCustomer.BackColor = System.Drawing.SystemColors.Control
        Me.lblPGCustomer.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPGCustomer.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPGCustomer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPGCustomer.Location = New System.Drawing.Point(20, 0)
        Me.lblPGCustomer.Name = "lblPGCustomer"
        Me.lblPGCustomer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPGCustomer.Size = New System.Drawing.Size(109, 16)
        Me.lblPGCustomer.TabIndex = 4
        Me.lblPGCustomer.Text = "lblPGCustomer :"
        '
        'lblPG
        '
        Me.lblPG.AutoSize = True
        Me.lblPG.BackColor = System.Drawing.SystemColors.Control
        Me.lblPG.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPG.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPG.Location = New System.Drawing.Point(3, 0)
        Me.lblPG.Name = "lblPG"
        Me.lblPG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPG.Size = New System.Drawing.Size(313, 22)
        Me.lblPG.TabIndex = 0
        Me.lblPG.Text = "lblPG :"
        '
        'fraId
        '
        Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraId.BackColor = System.Drawing.SystemColors.Control
        Me.fraId.Controls.Add(Me.lblCompanyCodeValue)
        Me.fraId.Controls.Add(Me.lblCompanyCode)
        Me.fraId.Controls.Add(Me.picPT)
        Me.fraId.Controls.Add(Me.mskCode)
        Me.fraId.Controls.Add(Me.lblCode)
        Me.fraId.Controls.Add(Me.lblCodevalue)
        Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraId.Location = New System.Drawing.Point(8, 6)
        Me.fraId.Name = "fraId"
        Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraId.Size = New System.Drawing.Size(705, 53)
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
        Me.lblCompanyCodeValue.Location = New System.Drawing.Point(437, 23)
        Me.lblCompanyCodeValue.Name = "lblCompanyCodeValue"
        Me.lblCompanyCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyCodeValue.Size = New System.Drawing.Size(77, 16)
        Me.lblCompanyCodeValue.TabIndex = 4
        Me.lblCompanyCodeValue.Text = "companyCode"
        '
        'lblCompanyCode
        '
        Me.lblCompanyCode.AutoSize = True
        Me.lblCompanyCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompanyCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompanyCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompanyCode.Location = New System.Drawing.Point(332, 23)
        Me.lblCompanyCode.Name = "lblCompanyCode"
        Me.lblCompanyCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyCode.Size = New System.Drawing.Size(99, 16)
        Me.lblCompanyCode.TabIndex = 3
        Me.lblCompanyCode.Text = "CompanyCode :"
        '
        'picPT
        '
        Me.picPT.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picPT.BackColor = System.Drawing.SystemColors.Control
        Me.picPT.Cursor = System.Windows.Forms.Cursors.Default
        Me.picPT.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picPT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picPT.Image = CType(resources.GetObject("picPT.Image"), System.Drawing.Image)
        Me.picPT.Location = New System.Drawing.Point(664, 15)
        Me.picPT.Name = "picPT"
        Me.picPT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picPT.Size = New System.Drawing.Size(32, 32)
        Me.picPT.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picPT.TabIndex = 4
        Me.picPT.TabStop = False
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
        Me.mskCode.Location = New System.Drawing.Point(75, 20)
        Me.mskCode.Mask = "AAAAA"
        Me.mskCode.MaxLength = CType(0, Short)
        Me.mskCode.Name = "mskCode"
        Me.mskCode.PasswordChar = Nothing
        Me.mskCode.PromptInclude = False
        Me.mskCode.Size = New System.Drawing.Size(69, 23)
        Me.mskCode.TabIndex = 2
        Me.mskCode.UpperLower = False
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCode.Location = New System.Drawing.Point(17, 23)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCode.Size = New System.Drawing.Size(46, 16)
        Me.lblCode.TabIndex = 0
        Me.lblCode.Text = "Code :"
        '
        'lblCodevalue
        '
        Me.lblCodevalue.AutoSize = True
        Me.lblCodevalue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodevalue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodevalue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodevalue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCodevalue.Location = New System.Drawing.Point(79, 24)
        Me.lblCodevalue.Name = "lblCodevalue"
        Me.lblCodevalue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodevalue.Size = New System.Drawing.Size(40, 16)
        Me.lblCodevalue.TabIndex = 1
        Me.lblCodevalue.Text = "Code"
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Enabled = False
        Me.cmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(459, 415)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(80, 27)
        Me.cmdOk.TabIndex = 5
        Me.cmdOk.Text = "&OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(546, 415)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 6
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
        Me.cmdHelp.Location = New System.Drawing.Point(633, 415)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 0
        Me.cmdHelp.Text = "A&ide"
        Me.cmdHelp.UseVisualStyleBackColor = True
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
        Me.mskLabel.Location = New System.Drawing.Point(83, 70)
        Me.mskLabel.Mask = Nothing
        Me.mskLabel.MaxLength = CType(64, Short)
        Me.mskLabel.Name = "mskLabel"
        Me.mskLabel.PasswordChar = Nothing
        Me.mskLabel.PromptInclude = False
        Me.mskLabel.Size = New System.Drawing.Size(630, 23)
        Me.mskLabel.TabIndex = 3
        Me.mskLabel.UpperLower = True
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel.Location = New System.Drawing.Point(24, 73)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel.Size = New System.Drawing.Size(53, 16)
        Me.lblLabel.TabIndex = 2
        Me.lblLabel.Text = "&Libellé :"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 54.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPG, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lstPG, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lstPGCustomer, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 2, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(6, 22)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(693, 272)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Picture1)
        Me.Panel1.Controls.Add(Me.lblPGCustomer)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(376, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(314, 16)
        Me.Panel1.TabIndex = 1
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.cmdAddPG, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdDeletePG, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(322, 25)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(48, 244)
        Me.TableLayoutPanel2.TabIndex = 6
        '
        'mdiStandardContract
        '
        Me.AcceptButton = Me.cmdOk
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(725, 454)
        Me.Controls.Add(Me.fraSale)
        Me.Controls.Add(Me.fraId)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.mskLabel)
        Me.Controls.Add(Me.lblLabel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 32)
        Me.MinimumSize = New System.Drawing.Size(733, 481)
        Me.Name = "mdiStandardContract"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "mdiStandardContract"
        Me.fraSale.ResumeLayout(False)
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraId.ResumeLayout(False)
        Me.fraId.PerformLayout()
        CType(Me.picPT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class

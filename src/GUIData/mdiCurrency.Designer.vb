Partial Class mdiCurrency
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		Me.MdiParent = mdiMainForm
		mdiMainForm.Show()
		Form_Initialize_Renamed()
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
	Public WithEvents cmdDelPrice As System.Windows.Forms.Button
	Public WithEvents ComboPrecision As System.Windows.Forms.ComboBox
	Public WithEvents mskCashPrecision As GXNumeric.GNumeric
    Public WithEvents GECmbCashRoundRule As GXECombo.GECombo
    Public WithEvents lblCashRoundRule As System.Windows.Forms.Label
    Public WithEvents lblPrecision As System.Windows.Forms.Label
    Public WithEvents lblCashPrecision As System.Windows.Forms.Label
    Public WithEvents fraPrecision As System.Windows.Forms.GroupBox
    Public WithEvents ComboRound As System.Windows.Forms.ComboBox
	Public WithEvents GEComboRound As GXECombo.GECombo
    Public WithEvents lblRound As System.Windows.Forms.Label
    Public WithEvents lblRoundRule As System.Windows.Forms.Label
    Public WithEvents fraBusiness As System.Windows.Forms.GroupBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents picCur As System.Windows.Forms.PictureBox
	Public WithEvents mskCode As GXMask.GMask
	Public WithEvents lblCodeValue As System.Windows.Forms.Label
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents fraId As System.Windows.Forms.GroupBox
    Public WithEvents mskLabel As GXMask.GMask
	Public WithEvents mskCodeAlpha As GXMask.GMask
	Public WithEvents lblCodeAlpha As System.Windows.Forms.Label
    Public WithEvents lblLabel As System.Windows.Forms.Label
    Friend WithEvents LblCodeISO As System.Windows.Forms.Label
    Friend WithEvents chkWithBlank As System.Windows.Forms.CheckBox
    Public WithEvents lblFormat As System.Windows.Forms.Label
    Public WithEvents mskFormat As GXMask.GMask
    Friend WithEvents chkIn As System.Windows.Forms.CheckBox
    Friend WithEvents lblCompanyCode As System.Windows.Forms.Label
    Friend WithEvents lblCompany As System.Windows.Forms.Label
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents chkSymbolFisrt As System.Windows.Forms.CheckBox
    Friend WithEvents lblDisplay As System.Windows.Forms.Label
    Friend WithEvents lblPreview As System.Windows.Forms.Label
    Friend WithEvents cmbCodeIsoList As System.Windows.Forms.ComboBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiCurrency))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdDelPrice = New System.Windows.Forms.Button
        Me.fraPrecision = New System.Windows.Forms.GroupBox
        Me.ComboPrecision = New System.Windows.Forms.ComboBox
        Me.mskCashPrecision = New GXNumeric.GNumeric
        Me.GECmbCashRoundRule = New GXECombo.GECombo
        Me.lblPrecision = New System.Windows.Forms.Label
        Me.lblCashRoundRule = New System.Windows.Forms.Label
        Me.lblCashPrecision = New System.Windows.Forms.Label
        Me.fraBusiness = New System.Windows.Forms.GroupBox
        Me.ComboRound = New System.Windows.Forms.ComboBox
        Me.GEComboRound = New GXECombo.GECombo
        Me.lblRound = New System.Windows.Forms.Label
        Me.lblRoundRule = New System.Windows.Forms.Label
        Me.cmbCodeIsoList = New System.Windows.Forms.ComboBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.fraId = New System.Windows.Forms.GroupBox
        Me.lblCompanyCode = New System.Windows.Forms.Label
        Me.lblCompany = New System.Windows.Forms.Label
        Me.picCur = New System.Windows.Forms.PictureBox
        Me.mskCode = New GXMask.GMask
        Me.lblCodeValue = New System.Windows.Forms.Label
        Me.lblCode = New System.Windows.Forms.Label
        Me.mskLabel = New GXMask.GMask
        Me.mskCodeAlpha = New GXMask.GMask
        Me.lblCodeAlpha = New System.Windows.Forms.Label
        Me.lblLabel = New System.Windows.Forms.Label
        Me.LblCodeISO = New System.Windows.Forms.Label
        Me.chkWithBlank = New System.Windows.Forms.CheckBox
        Me.lblFormat = New System.Windows.Forms.Label
        Me.mskFormat = New GXMask.GMask
        Me.chkIn = New System.Windows.Forms.CheckBox
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.chkSymbolFisrt = New System.Windows.Forms.CheckBox
        Me.lblDisplay = New System.Windows.Forms.Label
        Me.lblPreview = New System.Windows.Forms.Label
        Me.fraPrecision.SuspendLayout()
        CType(Me.mskCashPrecision, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GECmbCashRoundRule, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraBusiness.SuspendLayout()
        CType(Me.GEComboRound, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraId.SuspendLayout()
        CType(Me.picCur, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskCodeAlpha, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskFormat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdDelPrice
        '
        Me.cmdDelPrice.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelPrice.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelPrice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelPrice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelPrice.Location = New System.Drawing.Point(7, 3)
        Me.cmdDelPrice.Name = "cmdDelPrice"
        Me.cmdDelPrice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelPrice.Size = New System.Drawing.Size(274, 27)
        Me.cmdDelPrice.TabIndex = 15
        Me.cmdDelPrice.Text = "cmdDelPrice"
        Me.cmdDelPrice.UseVisualStyleBackColor = True
        '
        'fraPrecision
        '
        Me.fraPrecision.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraPrecision.BackColor = System.Drawing.SystemColors.Control
        Me.fraPrecision.Controls.Add(Me.ComboPrecision)
        Me.fraPrecision.Controls.Add(Me.mskCashPrecision)
        Me.fraPrecision.Controls.Add(Me.GECmbCashRoundRule)
        Me.fraPrecision.Controls.Add(Me.lblPrecision)
        Me.fraPrecision.Controls.Add(Me.lblCashRoundRule)
        Me.fraPrecision.Controls.Add(Me.lblCashPrecision)
        Me.fraPrecision.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraPrecision.Location = New System.Drawing.Point(11, 322)
        Me.fraPrecision.Name = "fraPrecision"
        Me.fraPrecision.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraPrecision.Size = New System.Drawing.Size(905, 104)
        Me.fraPrecision.TabIndex = 11
        Me.fraPrecision.TabStop = False
        Me.fraPrecision.Text = "fraPrecision"
        Me.fraPrecision.UseCompatibleTextRendering = True
        '
        'ComboPrecision
        '
        Me.ComboPrecision.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboPrecision.BackColor = System.Drawing.SystemColors.Window
        Me.ComboPrecision.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboPrecision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPrecision.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboPrecision.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboPrecision.Location = New System.Drawing.Point(806, 21)
        Me.ComboPrecision.Name = "ComboPrecision"
        Me.ComboPrecision.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboPrecision.Size = New System.Drawing.Size(83, 24)
        Me.ComboPrecision.TabIndex = 3
        '
        'mskCashPrecision
        '
        Me.mskCashPrecision.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskCashPrecision.BackColor = System.Drawing.SystemColors.Window
        Me.mskCashPrecision.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskCashPrecision.FontSize = CType(10, Short)
        Me.mskCashPrecision.GAllowEmpty = False
        Me.mskCashPrecision.GEnabled = True
        Me.mskCashPrecision.Location = New System.Drawing.Point(174, 22)
        Me.mskCashPrecision.Name = "mskCashPrecision"
        Me.mskCashPrecision.Negative = False
        Me.mskCashPrecision.Size = New System.Drawing.Size(540, 23)
        Me.mskCashPrecision.TabIndex = 1
        Me.mskCashPrecision.ViewFormat = "##,##0.00   "
        '
        'GECmbCashRoundRule
        '
        Me.GECmbCashRoundRule.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GECmbCashRoundRule.BoundText = ""
        Me.GECmbCashRoundRule.DatabaseName = Nothing
        Me.GECmbCashRoundRule.Domain = "0"
        Me.GECmbCashRoundRule.EmptyAllowed = False
        Me.GECmbCashRoundRule.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GECmbCashRoundRule.FontSize = 10
        Me.GECmbCashRoundRule.GEnabled = True
        Me.GECmbCashRoundRule.Language = Nothing
        Me.GECmbCashRoundRule.Location = New System.Drawing.Point(174, 64)
        Me.GECmbCashRoundRule.Name = "GECmbCashRoundRule"
        Me.GECmbCashRoundRule.Size = New System.Drawing.Size(540, 26)
        Me.GECmbCashRoundRule.TabIndex = 5
        '
        'lblPrecision
        '
        Me.lblPrecision.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPrecision.AutoSize = True
        Me.lblPrecision.BackColor = System.Drawing.SystemColors.Control
        Me.lblPrecision.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPrecision.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrecision.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPrecision.Location = New System.Drawing.Point(729, 24)
        Me.lblPrecision.Name = "lblPrecision"
        Me.lblPrecision.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPrecision.Size = New System.Drawing.Size(81, 16)
        Me.lblPrecision.TabIndex = 2
        Me.lblPrecision.Text = "lblPrecision :"
        '
        'lblCashRoundRule
        '
        Me.lblCashRoundRule.AutoSize = True
        Me.lblCashRoundRule.BackColor = System.Drawing.SystemColors.Control
        Me.lblCashRoundRule.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCashRoundRule.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCashRoundRule.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCashRoundRule.Location = New System.Drawing.Point(11, 69)
        Me.lblCashRoundRule.Name = "lblCashRoundRule"
        Me.lblCashRoundRule.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCashRoundRule.Size = New System.Drawing.Size(110, 16)
        Me.lblCashRoundRule.TabIndex = 4
        Me.lblCashRoundRule.Text = "lblCashRoundRule"
        '
        'lblCashPrecision
        '
        Me.lblCashPrecision.AutoSize = True
        Me.lblCashPrecision.BackColor = System.Drawing.SystemColors.Control
        Me.lblCashPrecision.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCashPrecision.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCashPrecision.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCashPrecision.Location = New System.Drawing.Point(11, 24)
        Me.lblCashPrecision.Name = "lblCashPrecision"
        Me.lblCashPrecision.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCashPrecision.Size = New System.Drawing.Size(109, 16)
        Me.lblCashPrecision.TabIndex = 0
        Me.lblCashPrecision.Text = "lblCashPrecision :"
        '
        'fraBusiness
        '
        Me.fraBusiness.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraBusiness.BackColor = System.Drawing.SystemColors.Control
        Me.fraBusiness.Controls.Add(Me.ComboRound)
        Me.fraBusiness.Controls.Add(Me.GEComboRound)
        Me.fraBusiness.Controls.Add(Me.lblRound)
        Me.fraBusiness.Controls.Add(Me.lblRoundRule)
        Me.fraBusiness.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraBusiness.Location = New System.Drawing.Point(11, 446)
        Me.fraBusiness.Name = "fraBusiness"
        Me.fraBusiness.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraBusiness.Size = New System.Drawing.Size(905, 108)
        Me.fraBusiness.TabIndex = 12
        Me.fraBusiness.TabStop = False
        Me.fraBusiness.Text = "fraBusiness"
        Me.fraBusiness.UseCompatibleTextRendering = True
        '
        'ComboRound
        '
        Me.ComboRound.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboRound.BackColor = System.Drawing.SystemColors.Window
        Me.ComboRound.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboRound.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboRound.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboRound.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboRound.Location = New System.Drawing.Point(174, 20)
        Me.ComboRound.Name = "ComboRound"
        Me.ComboRound.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboRound.Size = New System.Drawing.Size(540, 24)
        Me.ComboRound.TabIndex = 1
        '
        'GEComboRound
        '
        Me.GEComboRound.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GEComboRound.BoundText = ""
        Me.GEComboRound.DatabaseName = Nothing
        Me.GEComboRound.Domain = "0"
        Me.GEComboRound.EmptyAllowed = False
        Me.GEComboRound.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GEComboRound.FontSize = 10
        Me.GEComboRound.GEnabled = True
        Me.GEComboRound.Language = Nothing
        Me.GEComboRound.Location = New System.Drawing.Point(174, 63)
        Me.GEComboRound.Name = "GEComboRound"
        Me.GEComboRound.Size = New System.Drawing.Size(540, 27)
        Me.GEComboRound.TabIndex = 3
        '
        'lblRound
        '
        Me.lblRound.AutoSize = True
        Me.lblRound.BackColor = System.Drawing.SystemColors.Control
        Me.lblRound.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRound.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRound.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRound.Location = New System.Drawing.Point(10, 22)
        Me.lblRound.Name = "lblRound"
        Me.lblRound.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRound.Size = New System.Drawing.Size(70, 16)
        Me.lblRound.TabIndex = 0
        Me.lblRound.Text = "lblRound  :"
        '
        'lblRoundRule
        '
        Me.lblRoundRule.AutoSize = True
        Me.lblRoundRule.BackColor = System.Drawing.SystemColors.Control
        Me.lblRoundRule.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRoundRule.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRoundRule.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRoundRule.Location = New System.Drawing.Point(10, 63)
        Me.lblRoundRule.Name = "lblRoundRule"
        Me.lblRoundRule.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRoundRule.Size = New System.Drawing.Size(82, 16)
        Me.lblRoundRule.TabIndex = 2
        Me.lblRoundRule.Text = "lblRoundRule"
        '
        'cmbCodeIsoList
        '
        Me.cmbCodeIsoList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCodeIsoList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCodeIsoList.Font = New System.Drawing.Font("Courier New", 9.75!)
        Me.cmbCodeIsoList.FormattingEnabled = True
        Me.cmbCodeIsoList.Location = New System.Drawing.Point(813, 120)
        Me.cmbCodeIsoList.Name = "cmbCodeIsoList"
        Me.cmbCodeIsoList.Size = New System.Drawing.Size(83, 24)
        Me.cmbCodeIsoList.TabIndex = 6
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(287, 3)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 13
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
        Me.cmdCancel.Location = New System.Drawing.Point(373, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 14
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(459, 3)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 16
        Me.cmdHelp.Text = "cmdHelp"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'fraId
        '
        Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraId.BackColor = System.Drawing.SystemColors.Control
        Me.fraId.Controls.Add(Me.lblCompanyCode)
        Me.fraId.Controls.Add(Me.lblCompany)
        Me.fraId.Controls.Add(Me.picCur)
        Me.fraId.Controls.Add(Me.mskCode)
        Me.fraId.Controls.Add(Me.lblCodeValue)
        Me.fraId.Controls.Add(Me.lblCode)
        Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraId.Location = New System.Drawing.Point(7, 1)
        Me.fraId.Name = "fraId"
        Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraId.Size = New System.Drawing.Size(905, 60)
        Me.fraId.TabIndex = 0
        Me.fraId.TabStop = False
        Me.fraId.Text = "Identification"
        Me.fraId.UseCompatibleTextRendering = True
        '
        'lblCompanyCode
        '
        Me.lblCompanyCode.AutoSize = True
        Me.lblCompanyCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCompanyCode.Location = New System.Drawing.Point(432, 24)
        Me.lblCompanyCode.Name = "lblCompanyCode"
        Me.lblCompanyCode.Size = New System.Drawing.Size(35, 16)
        Me.lblCompanyCode.TabIndex = 31
        Me.lblCompanyCode.Text = "XXX"
        '
        'lblCompany
        '
        Me.lblCompany.AutoSize = True
        Me.lblCompany.Location = New System.Drawing.Point(344, 24)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.Size = New System.Drawing.Size(99, 16)
        Me.lblCompany.TabIndex = 30
        Me.lblCompany.Text = "CompanyCode :"
        '
        'picCur
        '
        Me.picCur.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picCur.Cursor = System.Windows.Forms.Cursors.Default
        Me.picCur.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picCur.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picCur.Image = CType(resources.GetObject("picCur.Image"), System.Drawing.Image)
        Me.picCur.Location = New System.Drawing.Point(857, 18)
        Me.picCur.Name = "picCur"
        Me.picCur.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picCur.Size = New System.Drawing.Size(32, 32)
        Me.picCur.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picCur.TabIndex = 29
        Me.picCur.TabStop = False
        '
        'mskCode
        '
        Me.mskCode.BackColor = System.Drawing.SystemColors.Window
        Me.mskCode.BorderStyle = 1
        Me.mskCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskCode.FontBold = False
        Me.mskCode.FontSize = CType(10, Short)
        Me.mskCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.mskCode.GEnabled = True
        Me.mskCode.Location = New System.Drawing.Point(179, 22)
        Me.mskCode.Mask = "99999"
        Me.mskCode.MaxLength = CType(0, Short)
        Me.mskCode.Name = "mskCode"
        Me.mskCode.PasswordChar = Nothing
        Me.mskCode.PromptInclude = False
        Me.mskCode.Size = New System.Drawing.Size(83, 23)
        Me.mskCode.TabIndex = 1
        Me.mskCode.UpperLower = False
        '
        'lblCodeValue
        '
        Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCodeValue.Location = New System.Drawing.Point(176, 24)
        Me.lblCodeValue.Name = "lblCodeValue"
        Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodeValue.Size = New System.Drawing.Size(77, 21)
        Me.lblCodeValue.TabIndex = 25
        Me.lblCodeValue.Text = "code"
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCode.Location = New System.Drawing.Point(15, 27)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCode.Size = New System.Drawing.Size(59, 16)
        Me.lblCode.TabIndex = 0
        Me.lblCode.Text = "lblCode :"
        '
        'mskLabel
        '
        Me.mskLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskLabel.BackColor = System.Drawing.SystemColors.Window
        Me.mskLabel.BorderStyle = 1
        Me.mskLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskLabel.FontBold = False
        Me.mskLabel.FontSize = CType(10, Short)
        Me.mskLabel.GEnabled = True
        Me.mskLabel.Location = New System.Drawing.Point(186, 73)
        Me.mskLabel.Mask = Nothing
        Me.mskLabel.MaxLength = CType(64, Short)
        Me.mskLabel.Name = "mskLabel"
        Me.mskLabel.PasswordChar = Nothing
        Me.mskLabel.PromptInclude = False
        Me.mskLabel.Size = New System.Drawing.Size(706, 23)
        Me.mskLabel.TabIndex = 2
        Me.mskLabel.UpperLower = True
        '
        'mskCodeAlpha
        '
        Me.mskCodeAlpha.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskCodeAlpha.BackColor = System.Drawing.SystemColors.Window
        Me.mskCodeAlpha.BorderStyle = 1
        Me.mskCodeAlpha.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskCodeAlpha.FontBold = False
        Me.mskCodeAlpha.FontSize = CType(10, Short)
        Me.mskCodeAlpha.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.mskCodeAlpha.GEnabled = True
        Me.mskCodeAlpha.Location = New System.Drawing.Point(186, 119)
        Me.mskCodeAlpha.Mask = Nothing
        Me.mskCodeAlpha.MaxLength = CType(3, Short)
        Me.mskCodeAlpha.Name = "mskCodeAlpha"
        Me.mskCodeAlpha.PasswordChar = Nothing
        Me.mskCodeAlpha.PromptInclude = False
        Me.mskCodeAlpha.Size = New System.Drawing.Size(535, 23)
        Me.mskCodeAlpha.TabIndex = 4
        Me.mskCodeAlpha.UpperLower = False
        '
        'lblCodeAlpha
        '
        Me.lblCodeAlpha.AutoSize = True
        Me.lblCodeAlpha.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodeAlpha.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodeAlpha.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeAlpha.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCodeAlpha.Location = New System.Drawing.Point(22, 122)
        Me.lblCodeAlpha.Name = "lblCodeAlpha"
        Me.lblCodeAlpha.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodeAlpha.Size = New System.Drawing.Size(91, 16)
        Me.lblCodeAlpha.TabIndex = 3
        Me.lblCodeAlpha.Text = "lblCodeAlpha :"
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel.Location = New System.Drawing.Point(22, 73)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel.Size = New System.Drawing.Size(60, 16)
        Me.lblLabel.TabIndex = 1
        Me.lblLabel.Text = "lblLabel :"
        '
        'LblCodeISO
        '
        Me.LblCodeISO.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblCodeISO.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.LblCodeISO.Location = New System.Drawing.Point(726, 122)
        Me.LblCodeISO.Name = "LblCodeISO"
        Me.LblCodeISO.Size = New System.Drawing.Size(127, 21)
        Me.LblCodeISO.TabIndex = 5
        Me.LblCodeISO.Text = "Code ISO"
        '
        'chkWithBlank
        '
        Me.chkWithBlank.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkWithBlank.AutoSize = True
        Me.chkWithBlank.Location = New System.Drawing.Point(3, 6)
        Me.chkWithBlank.Name = "chkWithBlank"
        Me.chkWithBlank.Size = New System.Drawing.Size(377, 20)
        Me.chkWithBlank.TabIndex = 9
        Me.chkWithBlank.Text = "chkWithBlank"
        Me.chkWithBlank.UseVisualStyleBackColor = True
        '
        'lblFormat
        '
        Me.lblFormat.AutoSize = True
        Me.lblFormat.BackColor = System.Drawing.SystemColors.Control
        Me.lblFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFormat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFormat.Location = New System.Drawing.Point(22, 169)
        Me.lblFormat.Name = "lblFormat"
        Me.lblFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFormat.Size = New System.Drawing.Size(71, 16)
        Me.lblFormat.TabIndex = 7
        Me.lblFormat.Text = "lblFormat :"
        '
        'mskFormat
        '
        Me.mskFormat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskFormat.BackColor = System.Drawing.SystemColors.Window
        Me.mskFormat.BorderStyle = 1
        Me.mskFormat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskFormat.FontBold = False
        Me.mskFormat.FontSize = CType(10, Short)
        Me.mskFormat.GEnabled = True
        Me.mskFormat.Location = New System.Drawing.Point(186, 166)
        Me.mskFormat.Mask = Nothing
        Me.mskFormat.MaxLength = CType(32, Short)
        Me.mskFormat.Name = "mskFormat"
        Me.mskFormat.PasswordChar = Nothing
        Me.mskFormat.PromptInclude = False
        Me.mskFormat.Size = New System.Drawing.Size(706, 23)
        Me.mskFormat.TabIndex = 8
        Me.mskFormat.UpperLower = True
        '
        'chkIn
        '
        Me.chkIn.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkIn.AutoSize = True
        Me.chkIn.Location = New System.Drawing.Point(3, 36)
        Me.chkIn.Name = "chkIn"
        Me.chkIn.Size = New System.Drawing.Size(377, 20)
        Me.chkIn.TabIndex = 10
        Me.chkIn.Text = "chkIn"
        Me.chkIn.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdHelp)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdCancel)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdOK)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdDelPrice)
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(374, 621)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(542, 37)
        Me.FlowLayoutPanel1.TabIndex = 18
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 53.86819!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 46.13181!))
        Me.TableLayoutPanel2.Controls.Add(Me.chkWithBlank, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.chkIn, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.chkSymbolFisrt, 1, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(183, 210)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(712, 59)
        Me.TableLayoutPanel2.TabIndex = 4
        '
        'chkSymbolFisrt
        '
        Me.chkSymbolFisrt.AutoSize = True
        Me.chkSymbolFisrt.Location = New System.Drawing.Point(386, 3)
        Me.chkSymbolFisrt.Name = "chkSymbolFisrt"
        Me.chkSymbolFisrt.Size = New System.Drawing.Size(95, 20)
        Me.chkSymbolFisrt.TabIndex = 11
        Me.chkSymbolFisrt.Text = "Symbol first"
        Me.chkSymbolFisrt.UseVisualStyleBackColor = True
        '
        'lblDisplay
        '
        Me.lblDisplay.AutoSize = True
        Me.lblDisplay.Location = New System.Drawing.Point(26, 283)
        Me.lblDisplay.Name = "lblDisplay"
        Me.lblDisplay.Size = New System.Drawing.Size(102, 16)
        Me.lblDisplay.TabIndex = 19
        Me.lblDisplay.Text = "Display preview:"
        '
        'lblPreview
        '
        Me.lblPreview.AutoSize = True
        Me.lblPreview.Location = New System.Drawing.Point(186, 283)
        Me.lblPreview.Name = "lblPreview"
        Me.lblPreview.Size = New System.Drawing.Size(29, 16)
        Me.lblPreview.TabIndex = 20
        Me.lblPreview.Text = "123"
        '
        'mdiCurrency
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(924, 669)
        Me.Controls.Add(Me.lblPreview)
        Me.Controls.Add(Me.lblDisplay)
        Me.Controls.Add(Me.mskCodeAlpha)
        Me.Controls.Add(Me.cmbCodeIsoList)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.LblCodeISO)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.lblFormat)
        Me.Controls.Add(Me.mskFormat)
        Me.Controls.Add(Me.fraPrecision)
        Me.Controls.Add(Me.fraBusiness)
        Me.Controls.Add(Me.fraId)
        Me.Controls.Add(Me.mskLabel)
        Me.Controls.Add(Me.lblCodeAlpha)
        Me.Controls.Add(Me.lblLabel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 27)
        Me.MinimumSize = New System.Drawing.Size(563, 448)
        Me.Name = "mdiCurrency"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "mdiCurrency"
        Me.fraPrecision.ResumeLayout(False)
        Me.fraPrecision.PerformLayout()
        CType(Me.mskCashPrecision, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GECmbCashRoundRule, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraBusiness.ResumeLayout(False)
        Me.fraBusiness.PerformLayout()
        CType(Me.GEComboRound, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraId.ResumeLayout(False)
        Me.fraId.PerformLayout()
        CType(Me.picCur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskCodeAlpha, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskFormat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region
End Class

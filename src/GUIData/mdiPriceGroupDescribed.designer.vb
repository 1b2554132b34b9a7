Partial Class mdiPriceGroupDescribed
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents chkExclusive As System.Windows.Forms.CheckBox
    Public WithEvents cmdSearchTicket As System.Windows.Forms.Button
    Public WithEvents cmdCalcul As System.Windows.Forms.Button
    Public WithEvents chkMorePrice As System.Windows.Forms.CheckBox
    Public WithEvents picMoney As System.Windows.Forms.PictureBox
    Public WithEvents lblCalendar As System.Windows.Forms.Label
    Public WithEvents lblGroup As System.Windows.Forms.Label
    Public WithEvents lblCalvalue As System.Windows.Forms.Label
    Public WithEvents lblGroupValue As System.Windows.Forms.Label
    Public WithEvents lblCodeValue As System.Windows.Forms.Label
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents fraId As System.Windows.Forms.GroupBox
    Public WithEvents cmdDelete As System.Windows.Forms.Button
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents mskSearchTicket As GXMask.GMask
    Public WithEvents GEcboReserved As GXECombo.GECombo
    Public WithEvents mskLabel As GXMask.GMask
    Public WithEvents lblLabel As System.Windows.Forms.Label
    Public WithEvents lblcboReserved As System.Windows.Forms.Label
    Friend WithEvents lblCompanyCode As System.Windows.Forms.Label
    Friend WithEvents lblCompany As System.Windows.Forms.Label
    Public WithEvents cmdNamesManager As System.Windows.Forms.Button
    Friend WithEvents tableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents panelSecondColumn As System.Windows.Forms.Panel
    Friend WithEvents panelFirstColumn As System.Windows.Forms.Panel
    Friend WithEvents cmdCopy As System.Windows.Forms.Button
    Friend WithEvents cmdPaste As System.Windows.Forms.Button
    Friend WithEvents List As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiPriceGroupDescribed))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkExclusive = New System.Windows.Forms.CheckBox()
        Me.cmdSearchTicket = New System.Windows.Forms.Button()
        Me.cmdCalcul = New System.Windows.Forms.Button()
        Me.chkMorePrice = New System.Windows.Forms.CheckBox()
        Me.fraId = New System.Windows.Forms.GroupBox()
        Me.lblCompanyCode = New System.Windows.Forms.Label()
        Me.lblCompany = New System.Windows.Forms.Label()
        Me.picMoney = New System.Windows.Forms.PictureBox()
        Me.lblCalendar = New System.Windows.Forms.Label()
        Me.lblGroup = New System.Windows.Forms.Label()
        Me.lblCalvalue = New System.Windows.Forms.Label()
        Me.lblGroupValue = New System.Windows.Forms.Label()
        Me.lblCodeValue = New System.Windows.Forms.Label()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.mskSearchTicket = New GXMask.GMask()
        Me.GEcboReserved = New GXECombo.GECombo()
        Me.mskLabel = New GXMask.GMask()
        Me.lblLabel = New System.Windows.Forms.Label()
        Me.lblcboReserved = New System.Windows.Forms.Label()
        Me.List = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.cmdNamesManager = New System.Windows.Forms.Button()
        Me.tableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.panelSecondColumn = New System.Windows.Forms.Panel()
        Me.panelFirstColumn = New System.Windows.Forms.Panel()
        Me.cmdCopy = New System.Windows.Forms.Button()
        Me.cmdPaste = New System.Windows.Forms.Button()
        Me.fraId.SuspendLayout()
        CType(Me.picMoney, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskSearchTicket, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GEcboReserved, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.List, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tableLayoutPanel.SuspendLayout()
        Me.panelSecondColumn.SuspendLayout()
        Me.panelFirstColumn.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkExclusive
        '
        Me.chkExclusive.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkExclusive.BackColor = System.Drawing.SystemColors.Control
        Me.chkExclusive.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkExclusive.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkExclusive.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkExclusive.Location = New System.Drawing.Point(120, 43)
        Me.chkExclusive.Name = "chkExclusive"
        Me.chkExclusive.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkExclusive.Size = New System.Drawing.Size(334, 25)
        Me.chkExclusive.TabIndex = 10
        Me.chkExclusive.Text = "&Tarification groupe de base"
        Me.chkExclusive.UseVisualStyleBackColor = False
        '
        'cmdSearchTicket
        '
        Me.cmdSearchTicket.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSearchTicket.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSearchTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSearchTicket.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSearchTicket.Image = CType(resources.GetObject("cmdSearchTicket.Image"), System.Drawing.Image)
        Me.cmdSearchTicket.Location = New System.Drawing.Point(103, 40)
        Me.cmdSearchTicket.Name = "cmdSearchTicket"
        Me.cmdSearchTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSearchTicket.Size = New System.Drawing.Size(32, 26)
        Me.cmdSearchTicket.TabIndex = 7
        Me.cmdSearchTicket.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdSearchTicket.UseVisualStyleBackColor = True
        '
        'cmdCalcul
        '
        Me.cmdCalcul.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCalcul.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCalcul.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCalcul.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCalcul.Image = CType(resources.GetObject("cmdCalcul.Image"), System.Drawing.Image)
        Me.cmdCalcul.Location = New System.Drawing.Point(150, 40)
        Me.cmdCalcul.Name = "cmdCalcul"
        Me.cmdCalcul.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCalcul.Size = New System.Drawing.Size(32, 26)
        Me.cmdCalcul.TabIndex = 8
        Me.cmdCalcul.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCalcul.UseVisualStyleBackColor = True
        '
        'chkMorePrice
        '
        Me.chkMorePrice.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMorePrice.BackColor = System.Drawing.SystemColors.Control
        Me.chkMorePrice.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkMorePrice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMorePrice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMorePrice.Location = New System.Drawing.Point(201, 41)
        Me.chkMorePrice.Name = "chkMorePrice"
        Me.chkMorePrice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkMorePrice.Size = New System.Drawing.Size(160, 27)
        Me.chkMorePrice.TabIndex = 9
        Me.chkMorePrice.Text = "&Prix de la prolongation"
        Me.chkMorePrice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkMorePrice.UseVisualStyleBackColor = True
        '
        'fraId
        '
        Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraId.BackColor = System.Drawing.SystemColors.Control
        Me.fraId.Controls.Add(Me.lblCompanyCode)
        Me.fraId.Controls.Add(Me.lblCompany)
        Me.fraId.Controls.Add(Me.picMoney)
        Me.fraId.Controls.Add(Me.lblCalendar)
        Me.fraId.Controls.Add(Me.lblGroup)
        Me.fraId.Controls.Add(Me.lblCalvalue)
        Me.fraId.Controls.Add(Me.lblGroupValue)
        Me.fraId.Controls.Add(Me.lblCodeValue)
        Me.fraId.Controls.Add(Me.lblCode)
        Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraId.Location = New System.Drawing.Point(6, 7)
        Me.fraId.Name = "fraId"
        Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraId.Size = New System.Drawing.Size(829, 59)
        Me.fraId.TabIndex = 0
        Me.fraId.TabStop = False
        Me.fraId.Text = "Identification"
        Me.fraId.UseCompatibleTextRendering = True
        '
        'lblCompanyCode
        '
        Me.lblCompanyCode.AutoSize = True
        Me.lblCompanyCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyCode.ForeColor = System.Drawing.Color.Navy
        Me.lblCompanyCode.Location = New System.Drawing.Point(681, 25)
        Me.lblCompanyCode.Name = "lblCompanyCode"
        Me.lblCompanyCode.Size = New System.Drawing.Size(26, 16)
        Me.lblCompanyCode.TabIndex = 7
        Me.lblCompanyCode.Text = "XX"
        '
        'lblCompany
        '
        Me.lblCompany.AutoSize = True
        Me.lblCompany.Location = New System.Drawing.Point(585, 25)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.Size = New System.Drawing.Size(99, 16)
        Me.lblCompany.TabIndex = 6
        Me.lblCompany.Text = "CompanyCode :"
        '
        'picMoney
        '
        Me.picMoney.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picMoney.Cursor = System.Windows.Forms.Cursors.Default
        Me.picMoney.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picMoney.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picMoney.Image = CType(resources.GetObject("picMoney.Image"), System.Drawing.Image)
        Me.picMoney.Location = New System.Drawing.Point(789, 17)
        Me.picMoney.Name = "picMoney"
        Me.picMoney.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picMoney.Size = New System.Drawing.Size(32, 32)
        Me.picMoney.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picMoney.TabIndex = 3
        Me.picMoney.TabStop = False
        '
        'lblCalendar
        '
        Me.lblCalendar.BackColor = System.Drawing.SystemColors.Control
        Me.lblCalendar.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCalendar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalendar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCalendar.Location = New System.Drawing.Point(181, 25)
        Me.lblCalendar.Name = "lblCalendar"
        Me.lblCalendar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCalendar.Size = New System.Drawing.Size(81, 17)
        Me.lblCalendar.TabIndex = 2
        Me.lblCalendar.Text = "Calendrier :"
        '
        'lblGroup
        '
        Me.lblGroup.AutoSize = True
        Me.lblGroup.BackColor = System.Drawing.SystemColors.Control
        Me.lblGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGroup.Location = New System.Drawing.Point(370, 25)
        Me.lblGroup.Name = "lblGroup"
        Me.lblGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGroup.Size = New System.Drawing.Size(103, 16)
        Me.lblGroup.TabIndex = 4
        Me.lblGroup.Text = "Groupe de titre :"
        '
        'lblCalvalue
        '
        Me.lblCalvalue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCalvalue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCalvalue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalvalue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCalvalue.Location = New System.Drawing.Point(263, 25)
        Me.lblCalvalue.Name = "lblCalvalue"
        Me.lblCalvalue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCalvalue.Size = New System.Drawing.Size(77, 16)
        Me.lblCalvalue.TabIndex = 3
        Me.lblCalvalue.Text = "WWWWW"
        '
        'lblGroupValue
        '
        Me.lblGroupValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblGroupValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGroupValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGroupValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblGroupValue.Location = New System.Drawing.Point(476, 25)
        Me.lblGroupValue.Name = "lblGroupValue"
        Me.lblGroupValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGroupValue.Size = New System.Drawing.Size(77, 16)
        Me.lblGroupValue.TabIndex = 5
        Me.lblGroupValue.Text = "WWWWW"
        '
        'lblCodeValue
        '
        Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCodeValue.Location = New System.Drawing.Point(86, 25)
        Me.lblCodeValue.Name = "lblCodeValue"
        Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodeValue.Size = New System.Drawing.Size(77, 16)
        Me.lblCodeValue.TabIndex = 1
        Me.lblCodeValue.Text = "WWWWW"
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCode.Location = New System.Drawing.Point(30, 25)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCode.Size = New System.Drawing.Size(46, 16)
        Me.lblCode.TabIndex = 0
        Me.lblCode.Text = "Code :"
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(531, 468)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(217, 27)
        Me.cmdDelete.TabIndex = 14
        Me.cmdDelete.Text = "Supprimer les tarifs"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(755, 468)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 15
        Me.cmdHelp.Text = "A&ide"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Enabled = False
        Me.cmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(357, 468)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(80, 27)
        Me.cmdOk.TabIndex = 12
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
        Me.cmdCancel.Location = New System.Drawing.Point(444, 468)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 13
        Me.cmdCancel.Text = "&Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'mskSearchTicket
        '
        Me.mskSearchTicket.BackColor = System.Drawing.SystemColors.Window
        Me.mskSearchTicket.BorderStyle = CType(1, Short)
        Me.mskSearchTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskSearchTicket.FontBold = False
        Me.mskSearchTicket.FontSize = CType(10, Short)
        Me.mskSearchTicket.GEnabled = True
        Me.mskSearchTicket.Location = New System.Drawing.Point(32, 41)
        Me.mskSearchTicket.Mask = Nothing
        Me.mskSearchTicket.MaxLength = CType(7, Short)
        Me.mskSearchTicket.Name = "mskSearchTicket"
        Me.mskSearchTicket.PasswordChar = ""
        Me.mskSearchTicket.PromptInclude = False
        Me.mskSearchTicket.Size = New System.Drawing.Size(65, 23)
        Me.mskSearchTicket.TabIndex = 6
        Me.mskSearchTicket.UpperLower = False
        '
        'GEcboReserved
        '
        Me.GEcboReserved.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GEcboReserved.BoundText = ""
        Me.GEcboReserved.DatabaseName = Nothing
        Me.GEcboReserved.Domain = "0"
        Me.GEcboReserved.EmptyAllowed = True
        Me.GEcboReserved.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GEcboReserved.FontSize = 10
        Me.GEcboReserved.GEnabled = True
        Me.GEcboReserved.Language = Nothing
        Me.GEcboReserved.Location = New System.Drawing.Point(120, 9)
        Me.GEcboReserved.Name = "GEcboReserved"
        Me.GEcboReserved.Size = New System.Drawing.Size(334, 25)
        Me.GEcboReserved.TabIndex = 4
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
        Me.mskLabel.Location = New System.Drawing.Point(103, 9)
        Me.mskLabel.Mask = Nothing
        Me.mskLabel.MaxLength = CType(64, Short)
        Me.mskLabel.Name = "mskLabel"
        Me.mskLabel.PasswordChar = ""
        Me.mskLabel.PromptInclude = False
        Me.mskLabel.Size = New System.Drawing.Size(223, 23)
        Me.mskLabel.TabIndex = 2
        Me.mskLabel.UpperLower = True
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel.Location = New System.Drawing.Point(29, 12)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel.Size = New System.Drawing.Size(60, 16)
        Me.lblLabel.TabIndex = 1
        Me.lblLabel.Text = "lblLabel :"
        '
        'lblcboReserved
        '
        Me.lblcboReserved.BackColor = System.Drawing.SystemColors.Control
        Me.lblcboReserved.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblcboReserved.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblcboReserved.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblcboReserved.Location = New System.Drawing.Point(3, 12)
        Me.lblcboReserved.Name = "lblcboReserved"
        Me.lblcboReserved.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblcboReserved.Size = New System.Drawing.Size(100, 19)
        Me.lblcboReserved.TabIndex = 3
        Me.lblcboReserved.Text = "lblcboReserved"
        '
        'List
        '
        Me.List.AllowColMove = False
        Me.List.AllowColSelect = False
        Me.List.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.List.CaptionHeight = 17
        Me.List.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.List.GroupByCaption = "Drag a column header here to group by that column"
        Me.List.Images.Add(CType(resources.GetObject("List.Images"), System.Drawing.Image))
        Me.List.Location = New System.Drawing.Point(10, 154)
        Me.List.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
        Me.List.Name = "List"
        Me.List.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.List.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.List.PreviewInfo.ZoomFactor = 75.0R
        Me.List.PrintInfo.PageSettings = CType(resources.GetObject("List.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.List.RowHeight = 15
        Me.List.Size = New System.Drawing.Size(823, 303)
        Me.List.TabIndex = 11
        Me.List.Text = "C1TrueDBGrid1"
        Me.List.PropBag = resources.GetString("List.PropBag")
        '
        'cmdNamesManager
        '
        Me.cmdNamesManager.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNamesManager.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNamesManager.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNamesManager.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNamesManager.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNamesManager.Image = CType(resources.GetObject("cmdNamesManager.Image"), System.Drawing.Image)
        Me.cmdNamesManager.Location = New System.Drawing.Point(332, 8)
        Me.cmdNamesManager.Name = "cmdNamesManager"
        Me.cmdNamesManager.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNamesManager.Size = New System.Drawing.Size(25, 26)
        Me.cmdNamesManager.TabIndex = 5
        Me.cmdNamesManager.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdNamesManager.UseVisualStyleBackColor = True
        '
        'tableLayoutPanel
        '
        Me.tableLayoutPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tableLayoutPanel.ColumnCount = 2
        Me.tableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 44.10012!))
        Me.tableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 55.89988!))
        Me.tableLayoutPanel.Controls.Add(Me.panelSecondColumn, 1, 0)
        Me.tableLayoutPanel.Controls.Add(Me.panelFirstColumn, 0, 0)
        Me.tableLayoutPanel.Location = New System.Drawing.Point(4, 68)
        Me.tableLayoutPanel.Name = "tableLayoutPanel"
        Me.tableLayoutPanel.RowCount = 1
        Me.tableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayoutPanel.Size = New System.Drawing.Size(831, 80)
        Me.tableLayoutPanel.TabIndex = 16
        '
        'panelSecondColumn
        '
        Me.panelSecondColumn.Controls.Add(Me.lblcboReserved)
        Me.panelSecondColumn.Controls.Add(Me.chkExclusive)
        Me.panelSecondColumn.Controls.Add(Me.GEcboReserved)
        Me.panelSecondColumn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelSecondColumn.Location = New System.Drawing.Point(369, 3)
        Me.panelSecondColumn.Name = "panelSecondColumn"
        Me.panelSecondColumn.Size = New System.Drawing.Size(459, 74)
        Me.panelSecondColumn.TabIndex = 1
        '
        'panelFirstColumn
        '
        Me.panelFirstColumn.Controls.Add(Me.lblLabel)
        Me.panelFirstColumn.Controls.Add(Me.cmdNamesManager)
        Me.panelFirstColumn.Controls.Add(Me.mskLabel)
        Me.panelFirstColumn.Controls.Add(Me.cmdSearchTicket)
        Me.panelFirstColumn.Controls.Add(Me.chkMorePrice)
        Me.panelFirstColumn.Controls.Add(Me.cmdCalcul)
        Me.panelFirstColumn.Controls.Add(Me.mskSearchTicket)
        Me.panelFirstColumn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelFirstColumn.Location = New System.Drawing.Point(3, 3)
        Me.panelFirstColumn.Name = "panelFirstColumn"
        Me.panelFirstColumn.Size = New System.Drawing.Size(360, 74)
        Me.panelFirstColumn.TabIndex = 0
        '
        'cmdCopy
        '
        Me.cmdCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCopy.Location = New System.Drawing.Point(9, 468)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(80, 27)
        Me.cmdCopy.TabIndex = 17
        Me.cmdCopy.Text = "Copy"
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'cmdPaste
        '
        Me.cmdPaste.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdPaste.Location = New System.Drawing.Point(95, 468)
        Me.cmdPaste.Name = "cmdPaste"
        Me.cmdPaste.Size = New System.Drawing.Size(80, 27)
        Me.cmdPaste.TabIndex = 18
        Me.cmdPaste.Text = "Paste"
        Me.cmdPaste.UseVisualStyleBackColor = True
        '
        'mdiPriceGroupDescribed
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(840, 514)
        Me.Controls.Add(Me.cmdPaste)
        Me.Controls.Add(Me.cmdCopy)
        Me.Controls.Add(Me.tableLayoutPanel)
        Me.Controls.Add(Me.List)
        Me.Controls.Add(Me.fraId)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MinimumSize = New System.Drawing.Size(856, 492)
        Me.Name = "mdiPriceGroupDescribed"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Groupe tarifaire "
        Me.fraId.ResumeLayout(False)
        Me.fraId.PerformLayout()
        CType(Me.picMoney, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskSearchTicket, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GEcboReserved, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.List, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tableLayoutPanel.ResumeLayout(False)
        Me.panelSecondColumn.ResumeLayout(False)
        Me.panelFirstColumn.ResumeLayout(False)
        Me.panelFirstColumn.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class

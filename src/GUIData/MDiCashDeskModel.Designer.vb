Partial Class mdiCashDeskModel
#Region "Windows Form Designer generated code "
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiCashDeskModel))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdConfig = New System.Windows.Forms.Button
        Me.SSTab1 = New System.Windows.Forms.TabControl
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage
        Me.ChkGeographic = New System.Windows.Forms.CheckBox
        Me.lblAccount = New System.Windows.Forms.Label
        Me.lblPassword = New System.Windows.Forms.Label
        Me.lblLabel = New System.Windows.Forms.Label
        Me.mskLabel = New GXMask.GMask
        Me.mskPassword = New GXMask.GMask
        Me.GComboAccount = New GXCombo.GCombo
        Me.fraValid = New System.Windows.Forms.GroupBox
        Me.chkValid = New System.Windows.Forms.CheckBox
        Me.GComboAct = New GXCombo.GCombo
        Me.lblCalact = New System.Windows.Forms.Label
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.lstInCC = New System.Windows.Forms.ListBox
        Me.LstOutCC = New System.Windows.Forms.ListBox
        Me.lstOutPG = New System.Windows.Forms.ListBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.picCC = New System.Windows.Forms.PictureBox
        Me.lblInCC = New System.Windows.Forms.Label
        Me.chkLockContractCustomer = New System.Windows.Forms.CheckBox
        Me.lstInPG = New System.Windows.Forms.ListBox
        Me.lstOutG = New System.Windows.Forms.ListBox
        Me.lblOutPG = New System.Windows.Forms.Label
        Me.lstInG = New System.Windows.Forms.ListBox
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel
        Me.cmdDelG = New System.Windows.Forms.Button
        Me.cmdAddG = New System.Windows.Forms.Button
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel
        Me.CmdDelPG = New System.Windows.Forms.Button
        Me.cmdAddPG = New System.Windows.Forms.Button
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.cmdDelCC = New System.Windows.Forms.Button
        Me.cmdAddCC = New System.Windows.Forms.Button
        Me.Panel10 = New System.Windows.Forms.Panel
        Me.lstInExp = New System.Windows.Forms.ListBox
        Me.lblExp = New System.Windows.Forms.Label
        Me.lstInExpCC = New System.Windows.Forms.CheckedListBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Picture3 = New System.Windows.Forms.PictureBox
        Me.lblInG = New System.Windows.Forms.Label
        Me.lblOutG = New System.Windows.Forms.Label
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.lblInPG = New System.Windows.Forms.Label
        Me.Picture1 = New System.Windows.Forms.PictureBox
        Me.lblOutCC = New System.Windows.Forms.Label
        Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage
        Me.TDBStock = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.CmndDelPap = New System.Windows.Forms.Button
        Me.CmndAddPap = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.fraId = New System.Windows.Forms.GroupBox
        Me.picBoy = New System.Windows.Forms.PictureBox
        Me.lblCode = New System.Windows.Forms.Label
        Me.lblCodeValue = New System.Windows.Forms.Label
        Me.panelValidationButtons = New System.Windows.Forms.FlowLayoutPanel
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboAccount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraValid.SuspendLayout()
        CType(Me.GComboAct, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.picCC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.Picture3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage2.SuspendLayout()
        CType(Me.TDBStock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraId.SuspendLayout()
        CType(Me.picBoy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelValidationButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdConfig
        '
        Me.cmdConfig.BackColor = System.Drawing.SystemColors.Control
        Me.cmdConfig.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdConfig.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConfig.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdConfig.Location = New System.Drawing.Point(523, 3)
        Me.cmdConfig.Name = "cmdConfig"
        Me.cmdConfig.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdConfig.Size = New System.Drawing.Size(80, 27)
        Me.cmdConfig.TabIndex = 3
        Me.cmdConfig.Text = "&Configurer"
        Me.cmdConfig.UseVisualStyleBackColor = True
        '
        'SSTab1
        '
        Me.SSTab1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
        Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(5, 59)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(925, 538)
        Me.SSTab1.TabIndex = 1
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.ChkGeographic)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblAccount)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblPassword)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.mskLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.mskPassword)
        Me._SSTab1_TabPage0.Controls.Add(Me.GComboAccount)
        Me._SSTab1_TabPage0.Controls.Add(Me.fraValid)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(917, 512)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "Tab 0"
        '
        'ChkGeographic
        '
        Me.ChkGeographic.AutoSize = True
        Me.ChkGeographic.BackColor = System.Drawing.SystemColors.Control
        Me.ChkGeographic.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkGeographic.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkGeographic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkGeographic.Location = New System.Drawing.Point(205, 179)
        Me.ChkGeographic.Name = "ChkGeographic"
        Me.ChkGeographic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkGeographic.Size = New System.Drawing.Size(91, 20)
        Me.ChkGeographic.TabIndex = 45
        Me.ChkGeographic.Text = "Geographic"
        Me.ChkGeographic.UseVisualStyleBackColor = False
        '
        'lblAccount
        '
        Me.lblAccount.AutoSize = True
        Me.lblAccount.BackColor = System.Drawing.SystemColors.Control
        Me.lblAccount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAccount.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAccount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAccount.Location = New System.Drawing.Point(28, 132)
        Me.lblAccount.Name = "lblAccount"
        Me.lblAccount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAccount.Size = New System.Drawing.Size(75, 16)
        Me.lblAccount.TabIndex = 2
        Me.lblAccount.Text = "lblAccount :"
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.BackColor = System.Drawing.SystemColors.Control
        Me.lblPassword.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPassword.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPassword.Location = New System.Drawing.Point(28, 81)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPassword.Size = New System.Drawing.Size(85, 16)
        Me.lblPassword.TabIndex = 0
        Me.lblPassword.Text = "lblPassword :"
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel.Location = New System.Drawing.Point(28, 30)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel.Size = New System.Drawing.Size(53, 16)
        Me.lblLabel.TabIndex = 56
        Me.lblLabel.Text = "&Libellé :"
        '
        'mskLabel
        '
        Me.mskLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.mskLabel.BackColor = System.Drawing.SystemColors.Window
        Me.mskLabel.BorderStyle = CType(1, Short)
        Me.mskLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskLabel.FontBold = False
        Me.mskLabel.FontSize = CType(10, Short)
        Me.mskLabel.GEnabled = True
        Me.mskLabel.Location = New System.Drawing.Point(205, 30)
        Me.mskLabel.Mask = Nothing
        Me.mskLabel.MaxLength = CType(64, Short)
        Me.mskLabel.Name = "mskLabel"
        Me.mskLabel.PasswordChar = Nothing
        Me.mskLabel.PromptInclude = False
        Me.mskLabel.Size = New System.Drawing.Size(676, 23)
        Me.mskLabel.TabIndex = 55
        Me.mskLabel.UpperLower = True
        '
        'mskPassword
        '
        Me.mskPassword.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.mskPassword.BackColor = System.Drawing.SystemColors.Window
        Me.mskPassword.BorderStyle = CType(1, Short)
        Me.mskPassword.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskPassword.FontBold = False
        Me.mskPassword.FontSize = CType(10, Short)
        Me.mskPassword.GEnabled = True
        Me.mskPassword.Location = New System.Drawing.Point(205, 81)
        Me.mskPassword.Mask = Nothing
        Me.mskPassword.MaxLength = CType(10, Short)
        Me.mskPassword.Name = "mskPassword"
        Me.mskPassword.PasswordChar = "*"
        Me.mskPassword.PromptInclude = False
        Me.mskPassword.Size = New System.Drawing.Size(676, 23)
        Me.mskPassword.TabIndex = 1
        Me.mskPassword.UpperLower = True
        '
        'GComboAccount
        '
        Me.GComboAccount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GComboAccount.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboAccount.BoundColumn = Nothing
        Me.GComboAccount.BoundText = ""
        Me.GComboAccount.DSN = Nothing
        Me.GComboAccount.FontSize = CType(10, Short)
        Me.GComboAccount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboAccount.GEnabled = True
        Me.GComboAccount.ListField = Nothing
        Me.GComboAccount.Location = New System.Drawing.Point(205, 131)
        Me.GComboAccount.Mask = Nothing
        Me.GComboAccount.MaxLength = CType(5, Short)
        Me.GComboAccount.Name = "GComboAccount"
        Me.GComboAccount.SelectedIndex = -1
        Me.GComboAccount.Size = New System.Drawing.Size(676, 25)
        Me.GComboAccount.SQL = Nothing
        Me.GComboAccount.TabIndex = 3
        Me.GComboAccount.Tabul = True
        Me.GComboAccount.TextProportion = 0.15
        Me.GComboAccount.UpperLower = False
        Me.GComboAccount.VisibleText = True
        '
        'fraValid
        '
        Me.fraValid.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.fraValid.BackColor = System.Drawing.SystemColors.Control
        Me.fraValid.Controls.Add(Me.chkValid)
        Me.fraValid.Controls.Add(Me.GComboAct)
        Me.fraValid.Controls.Add(Me.lblCalact)
        Me.fraValid.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraValid.Location = New System.Drawing.Point(31, 234)
        Me.fraValid.Name = "fraValid"
        Me.fraValid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraValid.Size = New System.Drawing.Size(870, 123)
        Me.fraValid.TabIndex = 36
        Me.fraValid.TabStop = False
        Me.fraValid.Text = "Autorisation de vente"
        Me.fraValid.UseCompatibleTextRendering = True
        '
        'chkValid
        '
        Me.chkValid.AutoSize = True
        Me.chkValid.BackColor = System.Drawing.SystemColors.Control
        Me.chkValid.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkValid.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkValid.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkValid.Location = New System.Drawing.Point(174, 22)
        Me.chkValid.Name = "chkValid"
        Me.chkValid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkValid.Size = New System.Drawing.Size(62, 20)
        Me.chkValid.TabIndex = 4
        Me.chkValid.Text = "&Valide"
        Me.chkValid.UseVisualStyleBackColor = False
        '
        'GComboAct
        '
        Me.GComboAct.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GComboAct.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboAct.BoundColumn = Nothing
        Me.GComboAct.BoundText = ""
        Me.GComboAct.DSN = Nothing
        Me.GComboAct.FontSize = CType(10, Short)
        Me.GComboAct.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GComboAct.GEnabled = True
        Me.GComboAct.ListField = Nothing
        Me.GComboAct.Location = New System.Drawing.Point(175, 64)
        Me.GComboAct.Mask = Nothing
        Me.GComboAct.MaxLength = CType(5, Short)
        Me.GComboAct.Name = "GComboAct"
        Me.GComboAct.SelectedIndex = -1
        Me.GComboAct.Size = New System.Drawing.Size(676, 24)
        Me.GComboAct.SQL = Nothing
        Me.GComboAct.TabIndex = 6
        Me.GComboAct.Tabul = True
        Me.GComboAct.TextProportion = 0.15
        Me.GComboAct.UpperLower = False
        Me.GComboAct.VisibleText = True
        '
        'lblCalact
        '
        Me.lblCalact.AutoSize = True
        Me.lblCalact.BackColor = System.Drawing.SystemColors.Control
        Me.lblCalact.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCalact.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalact.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCalact.Location = New System.Drawing.Point(18, 68)
        Me.lblCalact.Name = "lblCalact"
        Me.lblCalact.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCalact.Size = New System.Drawing.Size(72, 16)
        Me.lblCalact.TabIndex = 5
        Me.lblCalact.Text = "C&alendrier:"
        '
        '_SSTab1_TabPage1
        '
        Me._SSTab1_TabPage1.Controls.Add(Me.TableLayoutPanel1)
        Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        Me._SSTab1_TabPage1.Size = New System.Drawing.Size(917, 512)
        Me._SSTab1_TabPage1.TabIndex = 1
        Me._SSTab1_TabPage1.Text = "Tab 1"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 65.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lstInCC, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.LstOutCC, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lstOutPG, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.chkLockContractCustomer, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lstInPG, 2, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lstOutG, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.lblOutPG, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.lstInG, 2, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel4, 1, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel3, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel10, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lstInExpCC, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 2, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.lblOutG, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel5, 2, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.lblOutCC, 0, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(5, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 8
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(912, 509)
        Me.TableLayoutPanel1.TabIndex = 52
        '
        'lstInCC
        '
        Me.lstInCC.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstInCC.BackColor = System.Drawing.SystemColors.Window
        Me.lstInCC.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstInCC.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstInCC.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstInCC.IntegralHeight = False
        Me.lstInCC.ItemHeight = 16
        Me.lstInCC.Location = New System.Drawing.Point(491, 50)
        Me.lstInCC.Name = "lstInCC"
        Me.lstInCC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstInCC.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstInCC.Size = New System.Drawing.Size(418, 126)
        Me.lstInCC.TabIndex = 47
        '
        'LstOutCC
        '
        Me.LstOutCC.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LstOutCC.BackColor = System.Drawing.SystemColors.Window
        Me.LstOutCC.Cursor = System.Windows.Forms.Cursors.Default
        Me.LstOutCC.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstOutCC.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LstOutCC.IntegralHeight = False
        Me.LstOutCC.ItemHeight = 16
        Me.LstOutCC.Location = New System.Drawing.Point(3, 50)
        Me.LstOutCC.Name = "LstOutCC"
        Me.LstOutCC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LstOutCC.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.LstOutCC.Size = New System.Drawing.Size(417, 126)
        Me.LstOutCC.TabIndex = 46
        '
        'lstOutPG
        '
        Me.lstOutPG.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstOutPG.BackColor = System.Drawing.SystemColors.Window
        Me.lstOutPG.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstOutPG.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstOutPG.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstOutPG.IntegralHeight = False
        Me.lstOutPG.ItemHeight = 16
        Me.lstOutPG.Location = New System.Drawing.Point(3, 227)
        Me.lstOutPG.Name = "lstOutPG"
        Me.lstOutPG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstOutPG.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstOutPG.Size = New System.Drawing.Size(417, 126)
        Me.lstOutPG.Sorted = True
        Me.lstOutPG.TabIndex = 16
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.picCC)
        Me.Panel1.Controls.Add(Me.lblInCC)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(491, 30)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(418, 14)
        Me.Panel1.TabIndex = 55
        '
        'picCC
        '
        Me.picCC.Cursor = System.Windows.Forms.Cursors.Default
        Me.picCC.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picCC.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picCC.Image = CType(resources.GetObject("picCC.Image"), System.Drawing.Image)
        Me.picCC.Location = New System.Drawing.Point(2, -1)
        Me.picCC.Name = "picCC"
        Me.picCC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picCC.Size = New System.Drawing.Size(16, 16)
        Me.picCC.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picCC.TabIndex = 48
        Me.picCC.TabStop = False
        '
        'lblInCC
        '
        Me.lblInCC.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblInCC.AutoSize = True
        Me.lblInCC.BackColor = System.Drawing.SystemColors.Control
        Me.lblInCC.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInCC.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInCC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInCC.Location = New System.Drawing.Point(25, -2)
        Me.lblInCC.Name = "lblInCC"
        Me.lblInCC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInCC.Size = New System.Drawing.Size(115, 16)
        Me.lblInCC.TabIndex = 41
        Me.lblInCC.Text = "Titres du &groupe"
        '
        'chkLockContractCustomer
        '
        Me.chkLockContractCustomer.AutoSize = True
        Me.chkLockContractCustomer.BackColor = System.Drawing.SystemColors.Control
        Me.chkLockContractCustomer.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkLockContractCustomer.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLockContractCustomer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkLockContractCustomer.Location = New System.Drawing.Point(491, 182)
        Me.chkLockContractCustomer.Name = "chkLockContractCustomer"
        Me.chkLockContractCustomer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkLockContractCustomer.Size = New System.Drawing.Size(174, 19)
        Me.chkLockContractCustomer.TabIndex = 51
        Me.chkLockContractCustomer.Text = "chkLockContractCustomer"
        Me.chkLockContractCustomer.UseVisualStyleBackColor = False
        '
        'lstInPG
        '
        Me.lstInPG.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstInPG.BackColor = System.Drawing.SystemColors.Window
        Me.lstInPG.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstInPG.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstInPG.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstInPG.IntegralHeight = False
        Me.lstInPG.ItemHeight = 16
        Me.lstInPG.Location = New System.Drawing.Point(491, 227)
        Me.lstInPG.Name = "lstInPG"
        Me.lstInPG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstInPG.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstInPG.Size = New System.Drawing.Size(418, 126)
        Me.lstInPG.Sorted = True
        Me.lstInPG.TabIndex = 19
        '
        'lstOutG
        '
        Me.lstOutG.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstOutG.BackColor = System.Drawing.SystemColors.Window
        Me.lstOutG.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstOutG.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstOutG.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstOutG.IntegralHeight = False
        Me.lstOutG.ItemHeight = 16
        Me.lstOutG.Location = New System.Drawing.Point(3, 379)
        Me.lstOutG.Name = "lstOutG"
        Me.lstOutG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstOutG.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstOutG.Size = New System.Drawing.Size(417, 127)
        Me.lstOutG.Sorted = True
        Me.lstOutG.TabIndex = 22
        '
        'lblOutPG
        '
        Me.lblOutPG.AutoSize = True
        Me.lblOutPG.BackColor = System.Drawing.SystemColors.Control
        Me.lblOutPG.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOutPG.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblOutPG.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOutPG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOutPG.Location = New System.Drawing.Point(3, 208)
        Me.lblOutPG.Name = "lblOutPG"
        Me.lblOutPG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOutPG.Size = New System.Drawing.Size(417, 16)
        Me.lblOutPG.TabIndex = 15
        Me.lblOutPG.Text = "T&itres"
        '
        'lstInG
        '
        Me.lstInG.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstInG.BackColor = System.Drawing.SystemColors.Window
        Me.lstInG.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstInG.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstInG.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstInG.IntegralHeight = False
        Me.lstInG.ItemHeight = 16
        Me.lstInG.Location = New System.Drawing.Point(491, 379)
        Me.lstInG.Name = "lstInG"
        Me.lstInG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstInG.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstInG.Size = New System.Drawing.Size(418, 127)
        Me.lstInG.Sorted = True
        Me.lstInG.TabIndex = 25
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 1
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.cmdDelG, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.cmdAddG, 0, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(426, 379)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 2
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 51.68539!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 48.31461!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(59, 127)
        Me.TableLayoutPanel4.TabIndex = 52
        '
        'cmdDelG
        '
        Me.cmdDelG.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdDelG.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelG.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelG.Enabled = False
        Me.cmdDelG.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelG.Location = New System.Drawing.Point(11, 68)
        Me.cmdDelG.Name = "cmdDelG"
        Me.cmdDelG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelG.Size = New System.Drawing.Size(37, 29)
        Me.cmdDelG.TabIndex = 26
        Me.cmdDelG.Text = "<"
        Me.cmdDelG.UseVisualStyleBackColor = True
        '
        'cmdAddG
        '
        Me.cmdAddG.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdAddG.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddG.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddG.Enabled = False
        Me.cmdAddG.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddG.Location = New System.Drawing.Point(11, 33)
        Me.cmdAddG.Name = "cmdAddG"
        Me.cmdAddG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddG.Size = New System.Drawing.Size(37, 29)
        Me.cmdAddG.TabIndex = 23
        Me.cmdAddG.Text = ">"
        Me.cmdAddG.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.CmdDelPG, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.cmdAddPG, 0, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(426, 227)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 2
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 52.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 48.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(59, 126)
        Me.TableLayoutPanel3.TabIndex = 35
        '
        'CmdDelPG
        '
        Me.CmdDelPG.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.CmdDelPG.BackColor = System.Drawing.SystemColors.Control
        Me.CmdDelPG.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdDelPG.Enabled = False
        Me.CmdDelPG.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdDelPG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdDelPG.Location = New System.Drawing.Point(11, 68)
        Me.CmdDelPG.Name = "CmdDelPG"
        Me.CmdDelPG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdDelPG.Size = New System.Drawing.Size(37, 29)
        Me.CmdDelPG.TabIndex = 20
        Me.CmdDelPG.Text = "<"
        Me.CmdDelPG.UseVisualStyleBackColor = True
        '
        'cmdAddPG
        '
        Me.cmdAddPG.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdAddPG.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddPG.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddPG.Enabled = False
        Me.cmdAddPG.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddPG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddPG.Location = New System.Drawing.Point(11, 33)
        Me.cmdAddPG.Name = "cmdAddPG"
        Me.cmdAddPG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddPG.Size = New System.Drawing.Size(37, 29)
        Me.cmdAddPG.TabIndex = 17
        Me.cmdAddPG.Text = ">"
        Me.cmdAddPG.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.cmdDelCC, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdAddCC, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(426, 50)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 53.33333!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 46.66667!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(59, 126)
        Me.TableLayoutPanel2.TabIndex = 41
        '
        'cmdDelCC
        '
        Me.cmdDelCC.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdDelCC.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelCC.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelCC.Enabled = False
        Me.cmdDelCC.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelCC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelCC.Location = New System.Drawing.Point(11, 70)
        Me.cmdDelCC.Name = "cmdDelCC"
        Me.cmdDelCC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelCC.Size = New System.Drawing.Size(37, 29)
        Me.cmdDelCC.TabIndex = 39
        Me.cmdDelCC.Text = "<"
        Me.cmdDelCC.UseVisualStyleBackColor = True
        '
        'cmdAddCC
        '
        Me.cmdAddCC.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdAddCC.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddCC.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddCC.Enabled = False
        Me.cmdAddCC.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddCC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddCC.Location = New System.Drawing.Point(11, 35)
        Me.cmdAddCC.Name = "cmdAddCC"
        Me.cmdAddCC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddCC.Size = New System.Drawing.Size(37, 29)
        Me.cmdAddCC.TabIndex = 40
        Me.cmdAddCC.Text = ">"
        Me.cmdAddCC.UseVisualStyleBackColor = True
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.lstInExp)
        Me.Panel10.Controls.Add(Me.lblExp)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel10.Location = New System.Drawing.Point(3, 3)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(417, 21)
        Me.Panel10.TabIndex = 52
        '
        'lstInExp
        '
        Me.lstInExp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstInExp.BackColor = System.Drawing.SystemColors.Window
        Me.lstInExp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstInExp.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstInExp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstInExp.IntegralHeight = False
        Me.lstInExp.ItemHeight = 16
        Me.lstInExp.Location = New System.Drawing.Point(87, 0)
        Me.lstInExp.Name = "lstInExp"
        Me.lstInExp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstInExp.Size = New System.Drawing.Size(327, 21)
        Me.lstInExp.TabIndex = 14
        '
        'lblExp
        '
        Me.lblExp.AutoSize = True
        Me.lblExp.BackColor = System.Drawing.SystemColors.Control
        Me.lblExp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblExp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblExp.Location = New System.Drawing.Point(1, 2)
        Me.lblExp.Name = "lblExp"
        Me.lblExp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblExp.Size = New System.Drawing.Size(41, 16)
        Me.lblExp.TabIndex = 13
        Me.lblExp.Text = "T&itres"
        '
        'lstInExpCC
        '
        Me.lstInExpCC.BackColor = System.Drawing.SystemColors.Window
        Me.lstInExpCC.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstInExpCC.Dock = System.Windows.Forms.DockStyle.Top
        Me.lstInExpCC.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstInExpCC.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstInExpCC.IntegralHeight = False
        Me.lstInExpCC.Location = New System.Drawing.Point(491, 3)
        Me.lstInExpCC.Name = "lstInExpCC"
        Me.lstInExpCC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstInExpCC.Size = New System.Drawing.Size(418, 21)
        Me.lstInExpCC.Sorted = True
        Me.lstInExpCC.TabIndex = 43
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Picture3)
        Me.Panel2.Controls.Add(Me.lblInG)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(491, 359)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(418, 14)
        Me.Panel2.TabIndex = 53
        '
        'Picture3
        '
        Me.Picture3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Picture3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture3.Image = CType(resources.GetObject("Picture3.Image"), System.Drawing.Image)
        Me.Picture3.Location = New System.Drawing.Point(4, -2)
        Me.Picture3.Name = "Picture3"
        Me.Picture3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture3.Size = New System.Drawing.Size(16, 16)
        Me.Picture3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Picture3.TabIndex = 50
        Me.Picture3.TabStop = False
        '
        'lblInG
        '
        Me.lblInG.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblInG.AutoSize = True
        Me.lblInG.BackColor = System.Drawing.SystemColors.Control
        Me.lblInG.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInG.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInG.Location = New System.Drawing.Point(25, -2)
        Me.lblInG.Name = "lblInG"
        Me.lblInG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInG.Size = New System.Drawing.Size(115, 16)
        Me.lblInG.TabIndex = 24
        Me.lblInG.Text = "Titres du &groupe"
        '
        'lblOutG
        '
        Me.lblOutG.AutoSize = True
        Me.lblOutG.BackColor = System.Drawing.SystemColors.Control
        Me.lblOutG.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOutG.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblOutG.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOutG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOutG.Location = New System.Drawing.Point(3, 360)
        Me.lblOutG.Name = "lblOutG"
        Me.lblOutG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOutG.Size = New System.Drawing.Size(417, 16)
        Me.lblOutG.TabIndex = 21
        Me.lblOutG.Text = "lblOutG"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.lblInPG)
        Me.Panel5.Controls.Add(Me.Picture1)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel5.Location = New System.Drawing.Point(491, 207)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(418, 14)
        Me.Panel5.TabIndex = 54
        '
        'lblInPG
        '
        Me.lblInPG.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblInPG.AutoSize = True
        Me.lblInPG.BackColor = System.Drawing.SystemColors.Control
        Me.lblInPG.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInPG.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInPG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInPG.Location = New System.Drawing.Point(25, -2)
        Me.lblInPG.Name = "lblInPG"
        Me.lblInPG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInPG.Size = New System.Drawing.Size(115, 16)
        Me.lblInPG.TabIndex = 18
        Me.lblInPG.Text = "Titres du &groupe"
        '
        'Picture1
        '
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
        Me.Picture1.Location = New System.Drawing.Point(2, -2)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(16, 16)
        Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Picture1.TabIndex = 49
        Me.Picture1.TabStop = False
        '
        'lblOutCC
        '
        Me.lblOutCC.AutoSize = True
        Me.lblOutCC.BackColor = System.Drawing.SystemColors.Control
        Me.lblOutCC.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOutCC.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblOutCC.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOutCC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOutCC.Location = New System.Drawing.Point(3, 31)
        Me.lblOutCC.Name = "lblOutCC"
        Me.lblOutCC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOutCC.Size = New System.Drawing.Size(417, 16)
        Me.lblOutCC.TabIndex = 42
        Me.lblOutCC.Text = "&Clients en compte"
        '
        '_SSTab1_TabPage2
        '
        Me._SSTab1_TabPage2.Controls.Add(Me.TDBStock)
        Me._SSTab1_TabPage2.Controls.Add(Me.CmndDelPap)
        Me._SSTab1_TabPage2.Controls.Add(Me.CmndAddPap)
        Me._SSTab1_TabPage2.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
        Me._SSTab1_TabPage2.Size = New System.Drawing.Size(917, 512)
        Me._SSTab1_TabPage2.TabIndex = 2
        Me._SSTab1_TabPage2.Text = "Tab 2"
        '
        'TDBStock
        '
        Me.TDBStock.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TDBStock.CaptionHeight = 17
        Me.TDBStock.ExtendRightColumn = True
        Me.TDBStock.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TDBStock.GroupByCaption = "Drag a column header here to group by that column"
        Me.TDBStock.Images.Add(CType(resources.GetObject("TDBStock.Images"), System.Drawing.Image))
        Me.TDBStock.Location = New System.Drawing.Point(17, 16)
        Me.TDBStock.Name = "TDBStock"
        Me.TDBStock.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.TDBStock.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.TDBStock.PreviewInfo.ZoomFactor = 75
        Me.TDBStock.PrintInfo.PageSettings = CType(resources.GetObject("TDBStock.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.TDBStock.RowHeight = 15
        Me.TDBStock.Size = New System.Drawing.Size(884, 446)
        Me.TDBStock.TabIndex = 55
        Me.TDBStock.Text = "C1TrueDBGrid1"
        Me.TDBStock.PropBag = resources.GetString("TDBStock.PropBag")
        '
        'CmndDelPap
        '
        Me.CmndDelPap.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmndDelPap.BackColor = System.Drawing.SystemColors.Control
        Me.CmndDelPap.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmndDelPap.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmndDelPap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmndDelPap.Location = New System.Drawing.Point(821, 473)
        Me.CmndDelPap.Name = "CmndDelPap"
        Me.CmndDelPap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmndDelPap.Size = New System.Drawing.Size(80, 27)
        Me.CmndDelPap.TabIndex = 52
        Me.CmndDelPap.Text = "Suppr"
        Me.CmndDelPap.UseVisualStyleBackColor = True
        '
        'CmndAddPap
        '
        Me.CmndAddPap.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmndAddPap.BackColor = System.Drawing.SystemColors.Control
        Me.CmndAddPap.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmndAddPap.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmndAddPap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmndAddPap.Location = New System.Drawing.Point(735, 473)
        Me.CmndAddPap.Name = "CmndAddPap"
        Me.CmndAddPap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmndAddPap.Size = New System.Drawing.Size(80, 27)
        Me.CmndAddPap.TabIndex = 53
        Me.CmndAddPap.Text = "Ajout"
        Me.CmndAddPap.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(695, 3)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Text = "A&ide"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(609, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "&Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(437, 3)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'fraId
        '
        Me.fraId.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.fraId.BackColor = System.Drawing.SystemColors.Control
        Me.fraId.Controls.Add(Me.picBoy)
        Me.fraId.Controls.Add(Me.lblCode)
        Me.fraId.Controls.Add(Me.lblCodeValue)
        Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraId.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraId.Location = New System.Drawing.Point(5, -1)
        Me.fraId.Name = "fraId"
        Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraId.Size = New System.Drawing.Size(925, 54)
        Me.fraId.TabIndex = 0
        Me.fraId.TabStop = False
        Me.fraId.Text = "Identification"
        '
        'picBoy
        '
        Me.picBoy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picBoy.Cursor = System.Windows.Forms.Cursors.Default
        Me.picBoy.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picBoy.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picBoy.Image = CType(resources.GetObject("picBoy.Image"), System.Drawing.Image)
        Me.picBoy.Location = New System.Drawing.Point(885, 16)
        Me.picBoy.Name = "picBoy"
        Me.picBoy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picBoy.Size = New System.Drawing.Size(32, 32)
        Me.picBoy.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picBoy.TabIndex = 32
        Me.picBoy.TabStop = False
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCode.Location = New System.Drawing.Point(15, 24)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCode.Size = New System.Drawing.Size(46, 16)
        Me.lblCode.TabIndex = 34
        Me.lblCode.Text = "&Code :"
        '
        'lblCodeValue
        '
        Me.lblCodeValue.AutoSize = True
        Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCodeValue.Location = New System.Drawing.Point(106, 24)
        Me.lblCodeValue.Name = "lblCodeValue"
        Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodeValue.Size = New System.Drawing.Size(73, 16)
        Me.lblCodeValue.TabIndex = 33
        Me.lblCodeValue.Text = "WWWWW"
        '
        'panelValidationButtons
        '
        Me.panelValidationButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelValidationButtons.Controls.Add(Me.cmdHelp)
        Me.panelValidationButtons.Controls.Add(Me.cmdCancel)
        Me.panelValidationButtons.Controls.Add(Me.cmdConfig)
        Me.panelValidationButtons.Controls.Add(Me.cmdOK)
        Me.panelValidationButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.panelValidationButtons.Location = New System.Drawing.Point(152, 606)
        Me.panelValidationButtons.Name = "panelValidationButtons"
        Me.panelValidationButtons.Size = New System.Drawing.Size(778, 33)
        Me.panelValidationButtons.TabIndex = 6
        '
        'mdiCashDeskModel
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(938, 647)
        Me.Controls.Add(Me.panelValidationButtons)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.fraId)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 32)
        Me.MinimumSize = New System.Drawing.Size(799, 519)
        Me.Name = "mdiCashDeskModel"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "mdiCashDeskModel"
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me._SSTab1_TabPage0.PerformLayout()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskPassword, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboAccount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraValid.ResumeLayout(False)
        Me.fraValid.PerformLayout()
        CType(Me.GComboAct, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.picCC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.Picture3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage2.ResumeLayout(False)
        CType(Me.TDBStock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraId.ResumeLayout(False)
        Me.fraId.PerformLayout()
        CType(Me.picBoy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelValidationButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
	#End Region 
	
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdConfig As System.Windows.Forms.Button
    Public WithEvents lblAccount As System.Windows.Forms.Label
    Public WithEvents lblPassword As System.Windows.Forms.Label
    Public WithEvents lblLabel As System.Windows.Forms.Label
    Public WithEvents mskLabel As GXMask.GMask
    Public WithEvents mskPassword As GXMask.GMask
    Public WithEvents GComboAccount As GXCombo.GCombo
    Public WithEvents chkValid As System.Windows.Forms.CheckBox
    Public WithEvents GComboAct As GXCombo.GCombo
    Public WithEvents lblCalact As System.Windows.Forms.Label
    Public WithEvents fraValid As System.Windows.Forms.GroupBox
    Public WithEvents ChkGeographic As System.Windows.Forms.CheckBox
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents lblInG As System.Windows.Forms.Label
    Public WithEvents lblOutPG As System.Windows.Forms.Label
    Public WithEvents lblInPG As System.Windows.Forms.Label
    Public WithEvents lblExp As System.Windows.Forms.Label
    Public WithEvents lblOutG As System.Windows.Forms.Label
    Public WithEvents lblInCC As System.Windows.Forms.Label
    Public WithEvents lblOutCC As System.Windows.Forms.Label
    Public WithEvents lstOutG As System.Windows.Forms.ListBox
    Public WithEvents lstInG As System.Windows.Forms.ListBox
    Public WithEvents cmdAddG As System.Windows.Forms.Button
    Public WithEvents cmdDelG As System.Windows.Forms.Button
    Public WithEvents lstOutPG As System.Windows.Forms.ListBox
    Public WithEvents lstInPG As System.Windows.Forms.ListBox
    Public WithEvents cmdAddPG As System.Windows.Forms.Button
    Public WithEvents CmdDelPG As System.Windows.Forms.Button
    Public WithEvents lstInExp As System.Windows.Forms.ListBox
    Public WithEvents cmdDelCC As System.Windows.Forms.Button
    Public WithEvents cmdAddCC As System.Windows.Forms.Button
    Public WithEvents lstInExpCC As System.Windows.Forms.CheckedListBox
    Public WithEvents LstOutCC As System.Windows.Forms.ListBox
    Public WithEvents lstInCC As System.Windows.Forms.ListBox
    Public WithEvents picCC As System.Windows.Forms.PictureBox
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents Picture3 As System.Windows.Forms.PictureBox
    Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents CmndDelPap As System.Windows.Forms.Button
    Public WithEvents CmndAddPap As System.Windows.Forms.Button
    Public WithEvents _SSTab1_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents SSTab1 As System.Windows.Forms.TabControl
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents picBoy As System.Windows.Forms.PictureBox
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents lblCodeValue As System.Windows.Forms.Label
    Public WithEvents fraId As System.Windows.Forms.GroupBox
    Friend WithEvents panelValidationButtons As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents chkLockContractCustomer As System.Windows.Forms.CheckBox
    Friend WithEvents TDBStock As C1.Win.C1TrueDBGrid.C1TrueDBGrid
End Class

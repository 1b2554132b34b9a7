<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfig
#Region "Windows Form Designer generated code "
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfig))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me.TabPageGeneral = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.fraNewFonts = New System.Windows.Forms.GroupBox()
        Me._optNewFonts_1 = New System.Windows.Forms.RadioButton()
        Me._optNewFonts_0 = New System.Windows.Forms.RadioButton()
        Me.lblFontSize = New System.Windows.Forms.Label()
        Me.fraCurrency = New System.Windows.Forms.GroupBox()
        Me.cmbMainCurrency = New GXComboBox.GComboBox()
        Me.lblCurrency = New System.Windows.Forms.Label()
        Me.fraCancel = New System.Windows.Forms.GroupBox()
        Me.fraCancelNumber = New System.Windows.Forms.Panel()
        Me._optCancelNumber_0 = New System.Windows.Forms.RadioButton()
        Me._optCancelNumber_1 = New System.Windows.Forms.RadioButton()
        Me.lblCancelNumber = New System.Windows.Forms.Label()
        Me.frapaymentType = New System.Windows.Forms.GroupBox()
        Me.cmbTermPayment = New GXComboBox.GComboBox()
        Me.cmbCashPayment = New GXComboBox.GComboBox()
        Me.lblCash = New System.Windows.Forms.Label()
        Me.lblterm = New System.Windows.Forms.Label()
        Me.frBlockingReason = New System.Windows.Forms.GroupBox()
        Me.lblBlockingReason = New System.Windows.Forms.Label()
        Me.cmbBlockingReason = New GXComboBox.GComboBox()
        Me.fraMisc = New System.Windows.Forms.GroupBox()
        Me.chkFrenchFiscalRule = New System.Windows.Forms.CheckBox()
        Me.chkSaleProfileWithInventory = New System.Windows.Forms.CheckBox()
        Me.TabPageInternationalization = New System.Windows.Forms.TabPage()
        Me.fraLanguage = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdDeleteLanguage = New System.Windows.Forms.Button()
        Me.cmdAddLanguage = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lstLanguageAll = New System.Windows.Forms.ListBox()
        Me.lblLanguageAll = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lstLanguageIn = New System.Windows.Forms.ListBox()
        Me.lblLanguageIn = New System.Windows.Forms.Label()
        Me.TabPageUI = New System.Windows.Forms.TabPage()
        Me.mskLogo = New System.Windows.Forms.TextBox()
        Me.cmdSearch = New System.Windows.Forms.Button()
        Me.chkReturnList = New System.Windows.Forms.CheckBox()
        Me.lblLogo = New System.Windows.Forms.Label()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdDelSupport = New System.Windows.Forms.Button()
        Me.cmdAddSupport = New System.Windows.Forms.Button()
        Me.SSTab1.SuspendLayout()
        Me.TabPageGeneral.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.fraNewFonts.SuspendLayout()
        Me.fraCurrency.SuspendLayout()
        CType(Me.cmbMainCurrency, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraCancel.SuspendLayout()
        Me.fraCancelNumber.SuspendLayout()
        Me.frapaymentType.SuspendLayout()
        CType(Me.cmbTermPayment, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbCashPayment, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frBlockingReason.SuspendLayout()
        CType(Me.cmbBlockingReason, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraMisc.SuspendLayout()
        Me.TabPageInternationalization.SuspendLayout()
        Me.fraLanguage.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TabPageUI.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(624, 528)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "&OK"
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
        Me.cmdCancel.Location = New System.Drawing.Point(711, 528)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(798, 528)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 2
        Me.cmdHelp.Text = "A&ide"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'SSTab1
        '
        Me.SSTab1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SSTab1.Controls.Add(Me.TabPageGeneral)
        Me.SSTab1.Controls.Add(Me.TabPageInternationalization)
        Me.SSTab1.Controls.Add(Me.TabPageUI)
        Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(4, 8)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(874, 514)
        Me.SSTab1.TabIndex = 0
        '
        'TabPageGeneral
        '
        Me.TabPageGeneral.Controls.Add(Me.TableLayoutPanel1)
        Me.TabPageGeneral.Location = New System.Drawing.Point(4, 22)
        Me.TabPageGeneral.Name = "TabPageGeneral"
        Me.TabPageGeneral.Size = New System.Drawing.Size(866, 488)
        Me.TabPageGeneral.TabIndex = 0
        Me.TabPageGeneral.Text = "General"
        Me.TabPageGeneral.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.SystemColors.Control
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 295.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.fraNewFonts, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.fraCurrency, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.fraCancel, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.frapaymentType, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.frBlockingReason, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.fraMisc, 0, 3)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 40.79422!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 59.20578!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(866, 488)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'fraNewFonts
        '
        Me.fraNewFonts.BackColor = System.Drawing.SystemColors.Control
        Me.fraNewFonts.Controls.Add(Me._optNewFonts_1)
        Me.fraNewFonts.Controls.Add(Me._optNewFonts_0)
        Me.fraNewFonts.Controls.Add(Me.lblFontSize)
        Me.fraNewFonts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraNewFonts.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraNewFonts.Location = New System.Drawing.Point(574, 136)
        Me.fraNewFonts.Name = "fraNewFonts"
        Me.fraNewFonts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraNewFonts.Size = New System.Drawing.Size(289, 188)
        Me.fraNewFonts.TabIndex = 3
        Me.fraNewFonts.TabStop = False
        Me.fraNewFonts.Text = "fraNewFonts"
        Me.fraNewFonts.UseCompatibleTextRendering = True
        '
        '_optNewFonts_1
        '
        Me._optNewFonts_1.BackColor = System.Drawing.SystemColors.Control
        Me._optNewFonts_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optNewFonts_1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optNewFonts_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optNewFonts_1.Location = New System.Drawing.Point(12, 68)
        Me._optNewFonts_1.Name = "_optNewFonts_1"
        Me._optNewFonts_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optNewFonts_1.Size = New System.Drawing.Size(266, 20)
        Me._optNewFonts_1.TabIndex = 30
        Me._optNewFonts_1.Text = "optNewFonts"
        Me._optNewFonts_1.UseVisualStyleBackColor = False
        '
        '_optNewFonts_0
        '
        Me._optNewFonts_0.BackColor = System.Drawing.SystemColors.Control
        Me._optNewFonts_0.Checked = True
        Me._optNewFonts_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optNewFonts_0.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optNewFonts_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optNewFonts_0.Location = New System.Drawing.Point(12, 46)
        Me._optNewFonts_0.Name = "_optNewFonts_0"
        Me._optNewFonts_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optNewFonts_0.Size = New System.Drawing.Size(267, 20)
        Me._optNewFonts_0.TabIndex = 29
        Me._optNewFonts_0.TabStop = True
        Me._optNewFonts_0.Text = "optNewFonts"
        Me._optNewFonts_0.UseVisualStyleBackColor = False
        '
        'lblFontSize
        '
        Me.lblFontSize.AutoSize = True
        Me.lblFontSize.BackColor = System.Drawing.SystemColors.Control
        Me.lblFontSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFontSize.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFontSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFontSize.Location = New System.Drawing.Point(8, 26)
        Me.lblFontSize.Name = "lblFontSize"
        Me.lblFontSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFontSize.Size = New System.Drawing.Size(79, 16)
        Me.lblFontSize.TabIndex = 43
        Me.lblFontSize.Text = "lblFontSize :"
        '
        'fraCurrency
        '
        Me.fraCurrency.BackColor = System.Drawing.SystemColors.Control
        Me.fraCurrency.Controls.Add(Me.cmbMainCurrency)
        Me.fraCurrency.Controls.Add(Me.lblCurrency)
        Me.fraCurrency.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraCurrency.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCurrency.Location = New System.Drawing.Point(3, 3)
        Me.fraCurrency.Name = "fraCurrency"
        Me.fraCurrency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCurrency.Size = New System.Drawing.Size(565, 127)
        Me.fraCurrency.TabIndex = 0
        Me.fraCurrency.TabStop = False
        Me.fraCurrency.Text = "fraCurrency"
        Me.fraCurrency.UseCompatibleTextRendering = True
        '
        'cmbMainCurrency
        '
        Me.cmbMainCurrency.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbMainCurrency.BackColor = System.Drawing.SystemColors.Window
        Me.cmbMainCurrency.FontSize = CType(10, Short)
        Me.cmbMainCurrency.GEnabled = True
        Me.cmbMainCurrency.Location = New System.Drawing.Point(165, 31)
        Me.cmbMainCurrency.Mask = Nothing
        Me.cmbMainCurrency.MaxLength = CType(5, Short)
        Me.cmbMainCurrency.Name = "cmbMainCurrency"
        Me.cmbMainCurrency.SelectedIndex = -1
        Me.cmbMainCurrency.SelectedItem = Nothing
        Me.cmbMainCurrency.Size = New System.Drawing.Size(386, 24)
        Me.cmbMainCurrency.TabIndex = 2
        Me.cmbMainCurrency.Tabul = True
        Me.cmbMainCurrency.TextProportion = 0.16R
        Me.cmbMainCurrency.UpperLower = False
        Me.cmbMainCurrency.VisibleText = False
        '
        'lblCurrency
        '
        Me.lblCurrency.AutoSize = True
        Me.lblCurrency.BackColor = System.Drawing.SystemColors.Control
        Me.lblCurrency.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCurrency.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrency.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCurrency.Location = New System.Drawing.Point(6, 35)
        Me.lblCurrency.Name = "lblCurrency"
        Me.lblCurrency.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCurrency.Size = New System.Drawing.Size(81, 16)
        Me.lblCurrency.TabIndex = 1
        Me.lblCurrency.Text = "lblCurrency :"
        '
        'fraCancel
        '
        Me.fraCancel.BackColor = System.Drawing.SystemColors.Control
        Me.fraCancel.Controls.Add(Me.fraCancelNumber)
        Me.fraCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCancel.Location = New System.Drawing.Point(574, 3)
        Me.fraCancel.Name = "fraCancel"
        Me.fraCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCancel.Size = New System.Drawing.Size(289, 127)
        Me.fraCancel.TabIndex = 1
        Me.fraCancel.TabStop = False
        Me.fraCancel.Text = "fraCancel"
        Me.fraCancel.UseCompatibleTextRendering = True
        '
        'fraCancelNumber
        '
        Me.fraCancelNumber.BackColor = System.Drawing.SystemColors.Control
        Me.fraCancelNumber.Controls.Add(Me._optCancelNumber_0)
        Me.fraCancelNumber.Controls.Add(Me._optCancelNumber_1)
        Me.fraCancelNumber.Controls.Add(Me.lblCancelNumber)
        Me.fraCancelNumber.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraCancelNumber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraCancelNumber.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCancelNumber.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraCancelNumber.Location = New System.Drawing.Point(3, 19)
        Me.fraCancelNumber.Name = "fraCancelNumber"
        Me.fraCancelNumber.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCancelNumber.Size = New System.Drawing.Size(283, 105)
        Me.fraCancelNumber.TabIndex = 0
        Me.fraCancelNumber.Text = "Frame1"
        '
        '_optCancelNumber_0
        '
        Me._optCancelNumber_0.BackColor = System.Drawing.SystemColors.Control
        Me._optCancelNumber_0.Checked = True
        Me._optCancelNumber_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optCancelNumber_0.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optCancelNumber_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optCancelNumber_0.Location = New System.Drawing.Point(6, 26)
        Me._optCancelNumber_0.Name = "_optCancelNumber_0"
        Me._optCancelNumber_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optCancelNumber_0.Size = New System.Drawing.Size(264, 20)
        Me._optCancelNumber_0.TabIndex = 34
        Me._optCancelNumber_0.TabStop = True
        Me._optCancelNumber_0.Text = "optCancelNumber"
        Me._optCancelNumber_0.UseVisualStyleBackColor = False
        '
        '_optCancelNumber_1
        '
        Me._optCancelNumber_1.BackColor = System.Drawing.SystemColors.Control
        Me._optCancelNumber_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optCancelNumber_1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optCancelNumber_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optCancelNumber_1.Location = New System.Drawing.Point(6, 46)
        Me._optCancelNumber_1.Name = "_optCancelNumber_1"
        Me._optCancelNumber_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optCancelNumber_1.Size = New System.Drawing.Size(264, 27)
        Me._optCancelNumber_1.TabIndex = 33
        Me._optCancelNumber_1.Text = "optCancelNumber"
        Me._optCancelNumber_1.UseVisualStyleBackColor = False
        '
        'lblCancelNumber
        '
        Me.lblCancelNumber.AutoSize = True
        Me.lblCancelNumber.BackColor = System.Drawing.SystemColors.Control
        Me.lblCancelNumber.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCancelNumber.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCancelNumber.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCancelNumber.Location = New System.Drawing.Point(3, 6)
        Me.lblCancelNumber.Name = "lblCancelNumber"
        Me.lblCancelNumber.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCancelNumber.Size = New System.Drawing.Size(113, 16)
        Me.lblCancelNumber.TabIndex = 35
        Me.lblCancelNumber.Text = "lblCancelNumber :"
        '
        'frapaymentType
        '
        Me.frapaymentType.BackColor = System.Drawing.SystemColors.Control
        Me.frapaymentType.Controls.Add(Me.cmbTermPayment)
        Me.frapaymentType.Controls.Add(Me.cmbCashPayment)
        Me.frapaymentType.Controls.Add(Me.lblCash)
        Me.frapaymentType.Controls.Add(Me.lblterm)
        Me.frapaymentType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.frapaymentType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frapaymentType.Location = New System.Drawing.Point(3, 136)
        Me.frapaymentType.Name = "frapaymentType"
        Me.frapaymentType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frapaymentType.Size = New System.Drawing.Size(565, 188)
        Me.frapaymentType.TabIndex = 2
        Me.frapaymentType.TabStop = False
        Me.frapaymentType.Text = "frapaymentType"
        Me.frapaymentType.UseCompatibleTextRendering = True
        '
        'cmbTermPayment
        '
        Me.cmbTermPayment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTermPayment.BackColor = System.Drawing.SystemColors.Window
        Me.cmbTermPayment.FontSize = CType(10, Short)
        Me.cmbTermPayment.GEnabled = True
        Me.cmbTermPayment.Location = New System.Drawing.Point(165, 33)
        Me.cmbTermPayment.Mask = Nothing
        Me.cmbTermPayment.MaxLength = CType(5, Short)
        Me.cmbTermPayment.Name = "cmbTermPayment"
        Me.cmbTermPayment.SelectedIndex = -1
        Me.cmbTermPayment.SelectedItem = Nothing
        Me.cmbTermPayment.Size = New System.Drawing.Size(386, 24)
        Me.cmbTermPayment.TabIndex = 2
        Me.cmbTermPayment.Tabul = True
        Me.cmbTermPayment.TextProportion = 0.16R
        Me.cmbTermPayment.UpperLower = False
        Me.cmbTermPayment.VisibleText = False
        '
        'cmbCashPayment
        '
        Me.cmbCashPayment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCashPayment.BackColor = System.Drawing.SystemColors.Window
        Me.cmbCashPayment.FontSize = CType(10, Short)
        Me.cmbCashPayment.GEnabled = True
        Me.cmbCashPayment.Location = New System.Drawing.Point(165, 68)
        Me.cmbCashPayment.Mask = Nothing
        Me.cmbCashPayment.MaxLength = CType(5, Short)
        Me.cmbCashPayment.Name = "cmbCashPayment"
        Me.cmbCashPayment.SelectedIndex = -1
        Me.cmbCashPayment.SelectedItem = Nothing
        Me.cmbCashPayment.Size = New System.Drawing.Size(386, 24)
        Me.cmbCashPayment.TabIndex = 2
        Me.cmbCashPayment.Tabul = True
        Me.cmbCashPayment.TextProportion = 0.16R
        Me.cmbCashPayment.UpperLower = False
        Me.cmbCashPayment.VisibleText = False
        '
        'lblCash
        '
        Me.lblCash.AutoSize = True
        Me.lblCash.BackColor = System.Drawing.SystemColors.Control
        Me.lblCash.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCash.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCash.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCash.Location = New System.Drawing.Point(6, 72)
        Me.lblCash.Name = "lblCash"
        Me.lblCash.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCash.Size = New System.Drawing.Size(53, 16)
        Me.lblCash.TabIndex = 8
        Me.lblCash.Text = "Espèce:"
        '
        'lblterm
        '
        Me.lblterm.AutoSize = True
        Me.lblterm.BackColor = System.Drawing.SystemColors.Control
        Me.lblterm.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblterm.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblterm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblterm.Location = New System.Drawing.Point(6, 37)
        Me.lblterm.Name = "lblterm"
        Me.lblterm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblterm.Size = New System.Drawing.Size(67, 16)
        Me.lblterm.TabIndex = 6
        Me.lblterm.Text = "A Terme :"
        '
        'frBlockingReason
        '
        Me.frBlockingReason.Controls.Add(Me.lblBlockingReason)
        Me.frBlockingReason.Controls.Add(Me.cmbBlockingReason)
        Me.frBlockingReason.Location = New System.Drawing.Point(3, 330)
        Me.frBlockingReason.Name = "frBlockingReason"
        Me.frBlockingReason.Size = New System.Drawing.Size(565, 74)
        Me.frBlockingReason.TabIndex = 4
        Me.frBlockingReason.TabStop = False
        Me.frBlockingReason.Text = "Blocking reasons"
        '
        'lblBlockingReason
        '
        Me.lblBlockingReason.AutoSize = True
        Me.lblBlockingReason.Location = New System.Drawing.Point(6, 32)
        Me.lblBlockingReason.Name = "lblBlockingReason"
        Me.lblBlockingReason.Size = New System.Drawing.Size(102, 16)
        Me.lblBlockingReason.TabIndex = 19
        Me.lblBlockingReason.Text = "Blocking reason:"
        '
        'cmbBlockingReason
        '
        Me.cmbBlockingReason.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbBlockingReason.BackColor = System.Drawing.SystemColors.Window
        Me.cmbBlockingReason.FontSize = CType(10, Short)
        Me.cmbBlockingReason.GEnabled = True
        Me.cmbBlockingReason.Location = New System.Drawing.Point(165, 32)
        Me.cmbBlockingReason.Mask = Nothing
        Me.cmbBlockingReason.MaxLength = CType(5, Short)
        Me.cmbBlockingReason.Name = "cmbBlockingReason"
        Me.cmbBlockingReason.SelectedIndex = -1
        Me.cmbBlockingReason.SelectedItem = Nothing
        Me.cmbBlockingReason.Size = New System.Drawing.Size(386, 26)
        Me.cmbBlockingReason.TabIndex = 18
        Me.cmbBlockingReason.Tabul = True
        Me.cmbBlockingReason.TextProportion = 0.2R
        Me.cmbBlockingReason.UpperLower = False
        Me.cmbBlockingReason.VisibleText = True
        '
        'fraMisc
        '
        Me.fraMisc.Controls.Add(Me.chkFrenchFiscalRule)
        Me.fraMisc.Controls.Add(Me.chkSaleProfileWithInventory)
        Me.fraMisc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraMisc.Location = New System.Drawing.Point(3, 410)
        Me.fraMisc.Name = "fraMisc"
        Me.fraMisc.Size = New System.Drawing.Size(565, 75)
        Me.fraMisc.TabIndex = 5
        Me.fraMisc.TabStop = False
        Me.fraMisc.Text = "fraMisc"
        '
        'chkFrenchFiscalRule
        '
        Me.chkFrenchFiscalRule.AutoSize = True
        Me.chkFrenchFiscalRule.Location = New System.Drawing.Point(6, 49)
        Me.chkFrenchFiscalRule.Name = "chkFrenchFiscalRule"
        Me.chkFrenchFiscalRule.Size = New System.Drawing.Size(142, 20)
        Me.chkFrenchFiscalRule.TabIndex = 1
        Me.chkFrenchFiscalRule.Text = "chkFrenchFiscalRule"
        Me.chkFrenchFiscalRule.UseVisualStyleBackColor = True
        '
        'chkSaleProfileWithInventory
        '
        Me.chkSaleProfileWithInventory.AutoSize = True
        Me.chkSaleProfileWithInventory.Location = New System.Drawing.Point(6, 22)
        Me.chkSaleProfileWithInventory.Name = "chkSaleProfileWithInventory"
        Me.chkSaleProfileWithInventory.Size = New System.Drawing.Size(186, 20)
        Me.chkSaleProfileWithInventory.TabIndex = 0
        Me.chkSaleProfileWithInventory.Text = "chkSaleProfileWithInventory"
        Me.chkSaleProfileWithInventory.UseVisualStyleBackColor = True
        '
        'TabPageInternationalization
        '
        Me.TabPageInternationalization.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageInternationalization.Controls.Add(Me.fraLanguage)
        Me.TabPageInternationalization.Location = New System.Drawing.Point(4, 22)
        Me.TabPageInternationalization.Name = "TabPageInternationalization"
        Me.TabPageInternationalization.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageInternationalization.Size = New System.Drawing.Size(866, 488)
        Me.TabPageInternationalization.TabIndex = 3
        Me.TabPageInternationalization.Text = "Internationalization"
        '
        'fraLanguage
        '
        Me.fraLanguage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraLanguage.BackColor = System.Drawing.SystemColors.Control
        Me.fraLanguage.Controls.Add(Me.TableLayoutPanel2)
        Me.fraLanguage.Location = New System.Drawing.Point(16, 6)
        Me.fraLanguage.Name = "fraLanguage"
        Me.fraLanguage.Size = New System.Drawing.Size(844, 476)
        Me.fraLanguage.TabIndex = 25
        Me.fraLanguage.TabStop = False
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel3, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Panel3, 2, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 19)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(838, 454)
        Me.TableLayoutPanel2.TabIndex = 114
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.cmdDeleteLanguage, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.cmdAddLanguage, 0, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(397, 3)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 2
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(44, 448)
        Me.TableLayoutPanel3.TabIndex = 114
        '
        'cmdDeleteLanguage
        '
        Me.cmdDeleteLanguage.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDeleteLanguage.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDeleteLanguage.Enabled = False
        Me.cmdDeleteLanguage.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeleteLanguage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDeleteLanguage.Location = New System.Drawing.Point(3, 227)
        Me.cmdDeleteLanguage.Name = "cmdDeleteLanguage"
        Me.cmdDeleteLanguage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDeleteLanguage.Size = New System.Drawing.Size(37, 29)
        Me.cmdDeleteLanguage.TabIndex = 11
        Me.cmdDeleteLanguage.Text = "<"
        Me.cmdDeleteLanguage.UseVisualStyleBackColor = True
        '
        'cmdAddLanguage
        '
        Me.cmdAddLanguage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAddLanguage.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddLanguage.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddLanguage.Enabled = False
        Me.cmdAddLanguage.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddLanguage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddLanguage.Location = New System.Drawing.Point(3, 192)
        Me.cmdAddLanguage.Name = "cmdAddLanguage"
        Me.cmdAddLanguage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddLanguage.Size = New System.Drawing.Size(37, 29)
        Me.cmdAddLanguage.TabIndex = 10
        Me.cmdAddLanguage.Text = ">"
        Me.cmdAddLanguage.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lstLanguageAll)
        Me.Panel1.Controls.Add(Me.lblLanguageAll)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(388, 448)
        Me.Panel1.TabIndex = 107
        '
        'lstLanguageAll
        '
        Me.lstLanguageAll.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstLanguageAll.BackColor = System.Drawing.SystemColors.Window
        Me.lstLanguageAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstLanguageAll.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLanguageAll.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstLanguageAll.IntegralHeight = False
        Me.lstLanguageAll.ItemHeight = 16
        Me.lstLanguageAll.Location = New System.Drawing.Point(3, 26)
        Me.lstLanguageAll.Name = "lstLanguageAll"
        Me.lstLanguageAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstLanguageAll.Size = New System.Drawing.Size(381, 420)
        Me.lstLanguageAll.Sorted = True
        Me.lstLanguageAll.TabIndex = 9
        '
        'lblLanguageAll
        '
        Me.lblLanguageAll.AutoSize = True
        Me.lblLanguageAll.BackColor = System.Drawing.SystemColors.Control
        Me.lblLanguageAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLanguageAll.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLanguageAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLanguageAll.Location = New System.Drawing.Point(24, 3)
        Me.lblLanguageAll.Name = "lblLanguageAll"
        Me.lblLanguageAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLanguageAll.Size = New System.Drawing.Size(90, 16)
        Me.lblLanguageAll.TabIndex = 8
        Me.lblLanguageAll.Text = "lblLanguageAll"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.lstLanguageIn)
        Me.Panel3.Controls.Add(Me.lblLanguageIn)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(447, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(388, 448)
        Me.Panel3.TabIndex = 109
        '
        'lstLanguageIn
        '
        Me.lstLanguageIn.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstLanguageIn.BackColor = System.Drawing.SystemColors.Window
        Me.lstLanguageIn.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstLanguageIn.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLanguageIn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstLanguageIn.IntegralHeight = False
        Me.lstLanguageIn.ItemHeight = 16
        Me.lstLanguageIn.Location = New System.Drawing.Point(3, 22)
        Me.lstLanguageIn.Name = "lstLanguageIn"
        Me.lstLanguageIn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstLanguageIn.Size = New System.Drawing.Size(382, 420)
        Me.lstLanguageIn.TabIndex = 13
        '
        'lblLanguageIn
        '
        Me.lblLanguageIn.AutoSize = True
        Me.lblLanguageIn.BackColor = System.Drawing.SystemColors.Control
        Me.lblLanguageIn.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLanguageIn.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLanguageIn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLanguageIn.Location = New System.Drawing.Point(24, 3)
        Me.lblLanguageIn.Name = "lblLanguageIn"
        Me.lblLanguageIn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLanguageIn.Size = New System.Drawing.Size(98, 16)
        Me.lblLanguageIn.TabIndex = 12
        Me.lblLanguageIn.Text = "lblLanguageIn"
        '
        'TabPageUI
        '
        Me.TabPageUI.BackColor = System.Drawing.SystemColors.Control
        Me.TabPageUI.Controls.Add(Me.mskLogo)
        Me.TabPageUI.Controls.Add(Me.cmdSearch)
        Me.TabPageUI.Controls.Add(Me.chkReturnList)
        Me.TabPageUI.Controls.Add(Me.lblLogo)
        Me.TabPageUI.Location = New System.Drawing.Point(4, 22)
        Me.TabPageUI.Name = "TabPageUI"
        Me.TabPageUI.Size = New System.Drawing.Size(866, 488)
        Me.TabPageUI.TabIndex = 2
        Me.TabPageUI.Text = "UI"
        '
        'mskLogo
        '
        Me.mskLogo.AcceptsReturn = True
        Me.mskLogo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskLogo.BackColor = System.Drawing.SystemColors.Window
        Me.mskLogo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.mskLogo.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskLogo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.mskLogo.Location = New System.Drawing.Point(159, 24)
        Me.mskLogo.MaxLength = 64
        Me.mskLogo.Name = "mskLogo"
        Me.mskLogo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.mskLogo.Size = New System.Drawing.Size(652, 22)
        Me.mskLogo.TabIndex = 22
        '
        'cmdSearch
        '
        Me.cmdSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSearch.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSearch.Location = New System.Drawing.Point(817, 24)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSearch.Size = New System.Drawing.Size(33, 22)
        Me.cmdSearch.TabIndex = 23
        Me.cmdSearch.Text = "..."
        Me.cmdSearch.UseVisualStyleBackColor = True
        '
        'chkReturnList
        '
        Me.chkReturnList.BackColor = System.Drawing.SystemColors.Control
        Me.chkReturnList.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkReturnList.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkReturnList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkReturnList.Location = New System.Drawing.Point(159, 52)
        Me.chkReturnList.Name = "chkReturnList"
        Me.chkReturnList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkReturnList.Size = New System.Drawing.Size(377, 22)
        Me.chkReturnList.TabIndex = 20
        Me.chkReturnList.Text = "Check1"
        Me.chkReturnList.UseVisualStyleBackColor = False
        '
        'lblLogo
        '
        Me.lblLogo.AutoSize = True
        Me.lblLogo.BackColor = System.Drawing.SystemColors.Control
        Me.lblLogo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLogo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLogo.Location = New System.Drawing.Point(20, 26)
        Me.lblLogo.Name = "lblLogo"
        Me.lblLogo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLogo.Size = New System.Drawing.Size(53, 16)
        Me.lblLogo.TabIndex = 21
        Me.lblLogo.Text = "&Libellé :"
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 1
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.cmdDelSupport, 0, 1)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 2
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(200, 100)
        Me.TableLayoutPanel4.TabIndex = 0
        '
        'cmdDelSupport
        '
        Me.cmdDelSupport.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelSupport.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelSupport.Enabled = False
        Me.cmdDelSupport.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelSupport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelSupport.Location = New System.Drawing.Point(3, 23)
        Me.cmdDelSupport.Name = "cmdDelSupport"
        Me.cmdDelSupport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelSupport.Size = New System.Drawing.Size(37, 29)
        Me.cmdDelSupport.TabIndex = 11
        Me.cmdDelSupport.Text = "<"
        Me.cmdDelSupport.UseVisualStyleBackColor = True
        '
        'cmdAddSupport
        '
        Me.cmdAddSupport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAddSupport.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddSupport.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddSupport.Enabled = False
        Me.cmdAddSupport.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddSupport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddSupport.Location = New System.Drawing.Point(3, 103)
        Me.cmdAddSupport.Name = "cmdAddSupport"
        Me.cmdAddSupport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddSupport.Size = New System.Drawing.Size(37, 29)
        Me.cmdAddSupport.TabIndex = 10
        Me.cmdAddSupport.Text = ">"
        Me.cmdAddSupport.UseVisualStyleBackColor = True
        '
        'frmConfig
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(884, 562)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.SSTab1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 32)
        Me.Name = "frmConfig"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "frmConfig"
        Me.SSTab1.ResumeLayout(False)
        Me.TabPageGeneral.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.fraNewFonts.ResumeLayout(False)
        Me.fraNewFonts.PerformLayout()
        Me.fraCurrency.ResumeLayout(False)
        Me.fraCurrency.PerformLayout()
        CType(Me.cmbMainCurrency, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraCancel.ResumeLayout(False)
        Me.fraCancelNumber.ResumeLayout(False)
        Me.fraCancelNumber.PerformLayout()
        Me.frapaymentType.ResumeLayout(False)
        Me.frapaymentType.PerformLayout()
        CType(Me.cmbTermPayment, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbCashPayment, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frBlockingReason.ResumeLayout(False)
        Me.frBlockingReason.PerformLayout()
        CType(Me.cmbBlockingReason, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraMisc.ResumeLayout(False)
        Me.fraMisc.PerformLayout()
        Me.TabPageInternationalization.ResumeLayout(False)
        Me.fraLanguage.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.TabPageUI.ResumeLayout(False)
        Me.TabPageUI.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents lblCurrency As System.Windows.Forms.Label
    Public WithEvents fraCurrency As System.Windows.Forms.GroupBox
    Public WithEvents lblCash As System.Windows.Forms.Label
    Public WithEvents lblterm As System.Windows.Forms.Label
    Public WithEvents frapaymentType As System.Windows.Forms.GroupBox
    Public WithEvents _optCancelNumber_0 As System.Windows.Forms.RadioButton
    Public WithEvents _optCancelNumber_1 As System.Windows.Forms.RadioButton
    Public WithEvents lblCancelNumber As System.Windows.Forms.Label
    Public WithEvents fraCancelNumber As System.Windows.Forms.Panel
    Public WithEvents fraCancel As System.Windows.Forms.GroupBox
    Public WithEvents TabPageGeneral As System.Windows.Forms.TabPage
    Public WithEvents cmdSearch As System.Windows.Forms.Button
    Public WithEvents mskLogo As System.Windows.Forms.TextBox
    Public WithEvents chkReturnList As System.Windows.Forms.CheckBox
    Public WithEvents lblLogo As System.Windows.Forms.Label
    Public WithEvents TabPageUI As System.Windows.Forms.TabPage
    Public WithEvents SSTab1 As System.Windows.Forms.TabControl
    Public WithEvents fraNewFonts As System.Windows.Forms.GroupBox
    Public WithEvents _optNewFonts_1 As System.Windows.Forms.RadioButton
    Public WithEvents _optNewFonts_0 As System.Windows.Forms.RadioButton
    Friend WithEvents cmbMainCurrency As GXComboBox.GComboBox
    Friend WithEvents cmbTermPayment As GXComboBox.GComboBox
    Friend WithEvents cmbCashPayment As GXComboBox.GComboBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents cmdDelSupport As System.Windows.Forms.Button
    Public WithEvents cmdAddSupport As System.Windows.Forms.Button
    Friend WithEvents TabPageInternationalization As System.Windows.Forms.TabPage
    Friend WithEvents fraLanguage As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents cmdDeleteLanguage As System.Windows.Forms.Button
    Public WithEvents cmdAddLanguage As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents lstLanguageAll As System.Windows.Forms.ListBox
    Public WithEvents lblLanguageAll As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Public WithEvents lstLanguageIn As System.Windows.Forms.ListBox
    Public WithEvents lblLanguageIn As System.Windows.Forms.Label
    Friend WithEvents frBlockingReason As System.Windows.Forms.GroupBox
    Friend WithEvents lblBlockingReason As System.Windows.Forms.Label
    Friend WithEvents cmbBlockingReason As GXComboBox.GComboBox
    Friend WithEvents fraMisc As System.Windows.Forms.GroupBox
    Friend WithEvents chkSaleProfileWithInventory As System.Windows.Forms.CheckBox
    Friend WithEvents chkFrenchFiscalRule As System.Windows.Forms.CheckBox
    Public WithEvents lblFontSize As System.Windows.Forms.Label
#End Region
End Class

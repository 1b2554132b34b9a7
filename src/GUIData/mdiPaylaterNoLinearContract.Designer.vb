<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mdiPaylaterNoLinearContract
#Region "Windows Form Designer generated code "
    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiPaylaterNoLinearContract))
        Me.fraId = New System.Windows.Forms.GroupBox
        Me.lblCompanyCodeValue = New System.Windows.Forms.Label
        Me.lblCompanyCode = New System.Windows.Forms.Label
        Me.picPT = New System.Windows.Forms.PictureBox
        Me.mskCode = New GXMask.GMask
        Me.lblCode = New System.Windows.Forms.Label
        Me.lblCodevalue = New System.Windows.Forms.Label
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.mskLabel = New GXMask.GMask
        Me.lblLabel = New System.Windows.Forms.Label
        Me.picSelectedTickets = New System.Windows.Forms.PictureBox
        Me.LabelSelectedTickets = New System.Windows.Forms.Label
        Me.LabelTicketsToSelect = New System.Windows.Forms.Label
        Me.GridSelected = New TorvoZo.Windows.Forms.Grid
        Me.GridViewSelected = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.GridToSelect = New TorvoZo.Windows.Forms.Grid
        Me.GridViewToSelect = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.imageListSortOrder = New System.Windows.Forms.ImageList(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.fraId.SuspendLayout()
        CType(Me.picPT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSelectedTickets, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridSelected, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewSelected, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridToSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewToSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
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
        Me.fraId.Size = New System.Drawing.Size(1028, 53)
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
        Me.picPT.Location = New System.Drawing.Point(991, 14)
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
        Me.cmdOk.Location = New System.Drawing.Point(782, 602)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(80, 27)
        Me.cmdOk.TabIndex = 9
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
        Me.cmdCancel.Location = New System.Drawing.Point(869, 602)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "&Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Enabled = False
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(956, 602)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 11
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
        Me.mskLabel.Size = New System.Drawing.Size(948, 23)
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
        Me.lblLabel.Location = New System.Drawing.Point(24, 73)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel.Size = New System.Drawing.Size(53, 16)
        Me.lblLabel.TabIndex = 1
        Me.lblLabel.Text = "&Libellé :"
        '
        'picSelectedTickets
        '
        Me.picSelectedTickets.BackColor = System.Drawing.SystemColors.Control
        Me.picSelectedTickets.Cursor = System.Windows.Forms.Cursors.Default
        Me.picSelectedTickets.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picSelectedTickets.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picSelectedTickets.Image = CType(resources.GetObject("picSelectedTickets.Image"), System.Drawing.Image)
        Me.picSelectedTickets.Location = New System.Drawing.Point(1, 3)
        Me.picSelectedTickets.Name = "picSelectedTickets"
        Me.picSelectedTickets.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picSelectedTickets.Size = New System.Drawing.Size(16, 16)
        Me.picSelectedTickets.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picSelectedTickets.TabIndex = 125
        Me.picSelectedTickets.TabStop = False
        '
        'LabelSelectedTickets
        '
        Me.LabelSelectedTickets.AutoSize = True
        Me.LabelSelectedTickets.BackColor = System.Drawing.SystemColors.Control
        Me.LabelSelectedTickets.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelSelectedTickets.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSelectedTickets.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelSelectedTickets.Location = New System.Drawing.Point(23, 3)
        Me.LabelSelectedTickets.Name = "LabelSelectedTickets"
        Me.LabelSelectedTickets.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelSelectedTickets.Size = New System.Drawing.Size(139, 16)
        Me.LabelSelectedTickets.TabIndex = 7
        Me.LabelSelectedTickets.Text = "Titres sélectionnés :"
        '
        'LabelTicketsToSelect
        '
        Me.LabelTicketsToSelect.AutoSize = True
        Me.LabelTicketsToSelect.BackColor = System.Drawing.SystemColors.Control
        Me.LabelTicketsToSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelTicketsToSelect.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTicketsToSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelTicketsToSelect.Location = New System.Drawing.Point(3, 3)
        Me.LabelTicketsToSelect.Name = "LabelTicketsToSelect"
        Me.LabelTicketsToSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelTicketsToSelect.Size = New System.Drawing.Size(50, 16)
        Me.LabelTicketsToSelect.TabIndex = 3
        Me.LabelTicketsToSelect.Text = "Titres :"
        '
        'GridSelected
        '
        Me.GridSelected.DefaultImageAlignment = TorvoZo.Windows.Forms.Grid.ImageAlignment.MiddleCenter
        Me.GridSelected.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridSelected.EmbeddedNavigator.Name = ""
        Me.GridSelected.Location = New System.Drawing.Point(462, 45)
        Me.GridSelected.MainView = Me.GridViewSelected
        Me.GridSelected.Name = "GridSelected"
        Me.GridSelected.Size = New System.Drawing.Size(559, 449)
        Me.GridSelected.TabIndex = 8
        Me.GridSelected.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewSelected})
        '
        'GridViewSelected
        '
        Me.GridViewSelected.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.GridViewSelected.GridControl = Me.GridSelected
        Me.GridViewSelected.Name = "GridViewSelected"
        Me.GridViewSelected.OptionsBehavior.Editable = False
        Me.GridViewSelected.OptionsCustomization.AllowColumnMoving = False
        Me.GridViewSelected.OptionsCustomization.AllowFilter = False
        Me.GridViewSelected.OptionsPrint.UsePrintStyles = True
        Me.GridViewSelected.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.GridViewSelected.OptionsSelection.EnableAppearanceHideSelection = False
        Me.GridViewSelected.OptionsSelection.MultiSelect = True
        Me.GridViewSelected.OptionsSelection.UseIndicatorForSelection = False
        Me.GridViewSelected.OptionsView.RowAutoHeight = True
        Me.GridViewSelected.OptionsView.ShowAutoFilterRow = True
        Me.GridViewSelected.OptionsView.ShowDetailButtons = False
        Me.GridViewSelected.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.GridViewSelected.OptionsView.ShowGroupPanel = False
        Me.GridViewSelected.OptionsView.ShowIndicator = False
        Me.GridViewSelected.PaintStyleName = "WindowsXP"
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Enabled = False
        Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(3, 227)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(38, 29)
        Me.cmdDelete.TabIndex = 6
        Me.cmdDelete.Text = "< "
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.Enabled = False
        Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(3, 192)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(38, 29)
        Me.cmdAdd.TabIndex = 5
        Me.cmdAdd.Text = ">"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'GridToSelect
        '
        Me.GridToSelect.DefaultImageAlignment = TorvoZo.Windows.Forms.Grid.ImageAlignment.MiddleCenter
        Me.GridToSelect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridToSelect.EmbeddedNavigator.Name = ""
        Me.GridToSelect.Location = New System.Drawing.Point(3, 45)
        Me.GridToSelect.MainView = Me.GridViewToSelect
        Me.GridToSelect.Name = "GridToSelect"
        Me.GridToSelect.Size = New System.Drawing.Size(403, 449)
        Me.GridToSelect.TabIndex = 4
        Me.GridToSelect.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewToSelect})
        '
        'GridViewToSelect
        '
        Me.GridViewToSelect.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.GridViewToSelect.GridControl = Me.GridToSelect
        Me.GridViewToSelect.Name = "GridViewToSelect"
        Me.GridViewToSelect.OptionsBehavior.Editable = False
        Me.GridViewToSelect.OptionsCustomization.AllowColumnMoving = False
        Me.GridViewToSelect.OptionsCustomization.AllowFilter = False
        Me.GridViewToSelect.OptionsPrint.UsePrintStyles = True
        Me.GridViewToSelect.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.GridViewToSelect.OptionsSelection.EnableAppearanceHideSelection = False
        Me.GridViewToSelect.OptionsSelection.MultiSelect = True
        Me.GridViewToSelect.OptionsSelection.UseIndicatorForSelection = False
        Me.GridViewToSelect.OptionsView.RowAutoHeight = True
        Me.GridViewToSelect.OptionsView.ShowAutoFilterRow = True
        Me.GridViewToSelect.OptionsView.ShowDetailButtons = False
        Me.GridViewToSelect.OptionsView.ShowGroupPanel = False
        Me.GridViewToSelect.OptionsView.ShowIndicator = False
        Me.GridViewToSelect.PaintStyleName = "WindowsXP"
        '
        'imageListSortOrder
        '
        Me.imageListSortOrder.ImageStream = CType(resources.GetObject("imageListSortOrder.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageListSortOrder.TransparentColor = System.Drawing.Color.Transparent
        Me.imageListSortOrder.Images.SetKeyName(0, "")
        Me.imageListSortOrder.Images.SetKeyName(1, "")
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 42.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 58.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GridSelected, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GridToSelect, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 1, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 99)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 8.598725!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 91.40128!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1024, 497)
        Me.TableLayoutPanel1.TabIndex = 126
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.LabelTicketsToSelect)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(403, 36)
        Me.Panel2.TabIndex = 127
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.LabelSelectedTickets)
        Me.Panel1.Controls.Add(Me.picSelectedTickets)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(462, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(559, 36)
        Me.Panel1.TabIndex = 4
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.cmdAdd, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdDelete, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(412, 45)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(44, 449)
        Me.TableLayoutPanel2.TabIndex = 9
        '
        'mdiPaylaterNoLinearContract
        '
        Me.AcceptButton = Me.cmdOk
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(1048, 641)
        Me.Controls.Add(Me.TableLayoutPanel1)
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
        Me.MinimumSize = New System.Drawing.Size(791, 492)
        Me.Name = "mdiPaylaterNoLinearContract"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "mdiPaylaterNoLinearContract"
        Me.fraId.ResumeLayout(False)
        Me.fraId.PerformLayout()
        CType(Me.picPT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSelectedTickets, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridSelected, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewSelected, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridToSelect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewToSelect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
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
    Public WithEvents picSelectedTickets As System.Windows.Forms.PictureBox
    Public WithEvents LabelSelectedTickets As System.Windows.Forms.Label
    Public WithEvents LabelTicketsToSelect As System.Windows.Forms.Label
    Friend WithEvents GridSelected As TorvoZo.Windows.Forms.Grid
    Private WithEvents GridViewSelected As DevExpress.XtraGrid.Views.Grid.GridView
    Public WithEvents cmdDelete As System.Windows.Forms.Button
    Public WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents GridToSelect As TorvoZo.Windows.Forms.Grid
    Private WithEvents GridViewToSelect As DevExpress.XtraGrid.Views.Grid.GridView
    Private WithEvents imageListSortOrder As System.Windows.Forms.ImageList
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Public WithEvents lblLabel As System.Windows.Forms.Label
#End Region 
End Class

Partial Class mdiCalendar
    Inherits System.Windows.Forms.Form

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
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents lblType As System.Windows.Forms.Label
    Public WithEvents lblDefaultPeriod As System.Windows.Forms.Label
    Public WithEvents lblLabel As System.Windows.Forms.Label
    Public WithEvents mskLabel As GXMask.GMask
    Public WithEvents mskType As GXMask.GMask
    Public WithEvents cmdDelete As System.Windows.Forms.Button
    Public WithEvents cmdNew As System.Windows.Forms.Button
    Public WithEvents cmdOpen As System.Windows.Forms.Button
    Public WithEvents frmPT As System.Windows.Forms.GroupBox
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents lblView As System.Windows.Forms.Label
    Public WithEvents schCalendar As AxSCHEDOCXLib.AxSchedOCX
    Public WithEvents cmdDayWeek As System.Windows.Forms.Button
    Public WithEvents comboCalendar As System.Windows.Forms.ComboBox
    Public WithEvents fraControl As System.Windows.Forms.GroupBox
    Public WithEvents cmdOverlap As System.Windows.Forms.Button
    Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents SSTab1 As System.Windows.Forms.TabControl
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents picCalendar As System.Windows.Forms.PictureBox
    Public WithEvents lblCodeValue As System.Windows.Forms.Label
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents fraId As System.Windows.Forms.GroupBox
    Friend WithEvents TDBGrid1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Public WithEvents lblCompanyCodeValue As System.Windows.Forms.Label
    Public WithEvents lblCompanyCode As System.Windows.Forms.Label
    Public WithEvents cmdHole As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiCalendar))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.SSTab1 = New System.Windows.Forms.TabControl
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage
        Me.GComboPT = New GXCombo.GCombo
        Me.lblDefaultPeriod = New System.Windows.Forms.Label
        Me.lblLabel = New System.Windows.Forms.Label
        Me.mskLabel = New GXMask.GMask
        Me.frmPT = New System.Windows.Forms.GroupBox
        Me.TDBGrid1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdNew = New System.Windows.Forms.Button
        Me.cmdOpen = New System.Windows.Forms.Button
        Me.lblType = New System.Windows.Forms.Label
        Me.mskType = New GXMask.GMask
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage
        Me.cmdOverlap = New System.Windows.Forms.Button
        Me.comboCalendar = New System.Windows.Forms.ComboBox
        Me.PanelCalendar = New System.Windows.Forms.Panel
        Me.schCalendar = New AxSCHEDOCXLib.AxSchedOCX
        Me.lblView = New System.Windows.Forms.Label
        Me.cmdDayWeek = New System.Windows.Forms.Button
        Me.fraControl = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.fraId = New System.Windows.Forms.GroupBox
        Me.lblCompanyCodeValue = New System.Windows.Forms.Label
        Me.lblCompanyCode = New System.Windows.Forms.Label
        Me.picCalendar = New System.Windows.Forms.PictureBox
        Me.lblCodeValue = New System.Windows.Forms.Label
        Me.lblCode = New System.Windows.Forms.Label
        Me.cmdHole = New System.Windows.Forms.Button
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        CType(Me.GComboPT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmPT.SuspendLayout()
        CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage1.SuspendLayout()
        Me.PanelCalendar.SuspendLayout()
        CType(Me.schCalendar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraId.SuspendLayout()
        CType(Me.picCalendar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(1004, 656)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 4
        Me.cmdHelp.Text = "A&ide"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'SSTab1
        '
        Me.SSTab1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.SSTab1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(8, 71)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(1076, 576)
        Me.SSTab1.TabIndex = 1
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.GComboPT)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblDefaultPeriod)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.mskLabel)
        Me._SSTab1_TabPage0.Controls.Add(Me.frmPT)
        Me._SSTab1_TabPage0.Controls.Add(Me.mskType)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(1068, 550)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "&Caractéristiques"
        '
        'GComboPT
        '
        Me.GComboPT.AccessibleDescription = "s"
        Me.GComboPT.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboPT.BackColor = System.Drawing.SystemColors.Window
        Me.GComboPT.BoundColumn = Nothing
        Me.GComboPT.BoundText = ""
        Me.GComboPT.DSN = Nothing
        Me.GComboPT.FontSize = CType(10, Short)
        Me.GComboPT.GEnabled = True
        Me.GComboPT.ListField = Nothing
        Me.GComboPT.Location = New System.Drawing.Point(153, 58)
        Me.GComboPT.Mask = Nothing
        Me.GComboPT.MaxLength = CType(5, Short)
        Me.GComboPT.Name = "GComboPT"
        Me.GComboPT.SelectedIndex = -1
        Me.GComboPT.Size = New System.Drawing.Size(639, 25)
        Me.GComboPT.SQL = Nothing
        Me.GComboPT.TabIndex = 50
        Me.GComboPT.Tabul = True
        Me.GComboPT.TextProportion = 0.2
        Me.GComboPT.UpperLower = False
        Me.GComboPT.VisibleText = True
        '
        'lblDefaultPeriod
        '
        Me.lblDefaultPeriod.AutoSize = True
        Me.lblDefaultPeriod.BackColor = System.Drawing.SystemColors.Control
        Me.lblDefaultPeriod.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDefaultPeriod.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDefaultPeriod.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDefaultPeriod.Location = New System.Drawing.Point(28, 64)
        Me.lblDefaultPeriod.Name = "lblDefaultPeriod"
        Me.lblDefaultPeriod.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDefaultPeriod.Size = New System.Drawing.Size(123, 16)
        Me.lblDefaultPeriod.TabIndex = 0
        Me.lblDefaultPeriod.Text = "Période par &défaut :"
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel.Location = New System.Drawing.Point(29, 32)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel.Size = New System.Drawing.Size(53, 16)
        Me.lblLabel.TabIndex = 25
        Me.lblLabel.Text = "&Libellé :"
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
        Me.mskLabel.Location = New System.Drawing.Point(153, 24)
        Me.mskLabel.Mask = Nothing
        Me.mskLabel.MaxLength = CType(64, Short)
        Me.mskLabel.Name = "mskLabel"
        Me.mskLabel.PasswordChar = ""
        Me.mskLabel.PromptInclude = False
        Me.mskLabel.Size = New System.Drawing.Size(640, 23)
        Me.mskLabel.TabIndex = 24
        Me.mskLabel.UpperLower = True
        '
        'frmPT
        '
        Me.frmPT.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.frmPT.BackColor = System.Drawing.SystemColors.Control
        Me.frmPT.Controls.Add(Me.TDBGrid1)
        Me.frmPT.Controls.Add(Me.cmdDelete)
        Me.frmPT.Controls.Add(Me.cmdNew)
        Me.frmPT.Controls.Add(Me.cmdOpen)
        Me.frmPT.Controls.Add(Me.lblType)
        Me.frmPT.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmPT.Location = New System.Drawing.Point(20, 96)
        Me.frmPT.Name = "frmPT"
        Me.frmPT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmPT.Size = New System.Drawing.Size(1029, 439)
        Me.frmPT.TabIndex = 20
        Me.frmPT.TabStop = False
        Me.frmPT.Text = "frmPT"
        Me.frmPT.UseCompatibleTextRendering = True
        '
        'TDBGrid1
        '
        Me.TDBGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TDBGrid1.CaptionHeight = 17
        Me.TDBGrid1.GroupByCaption = "Drag a column header here to group by that column"
        Me.TDBGrid1.Images.Add(CType(resources.GetObject("TDBGrid1.Images"), System.Drawing.Image))
        Me.TDBGrid1.Location = New System.Drawing.Point(21, 21)
        Me.TDBGrid1.Name = "TDBGrid1"
        Me.TDBGrid1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.TDBGrid1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.TDBGrid1.PreviewInfo.ZoomFactor = 75
        Me.TDBGrid1.PrintInfo.PageSettings = CType(resources.GetObject("TDBGrid1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.TDBGrid1.RowHeight = 15
        Me.TDBGrid1.Size = New System.Drawing.Size(990, 364)
        Me.TDBGrid1.TabIndex = 10
        Me.TDBGrid1.Text = "C1TrueDBGrid1"
        Me.TDBGrid1.PropBag = resources.GetString("TDBGrid1.PropBag")
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(931, 400)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(80, 27)
        Me.cmdDelete.TabIndex = 5
        Me.cmdDelete.Text = "&Supprimer"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdNew
        '
        Me.cmdNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNew.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNew.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNew.Location = New System.Drawing.Point(845, 400)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNew.Size = New System.Drawing.Size(80, 27)
        Me.cmdNew.TabIndex = 4
        Me.cmdNew.Text = "&Nouveau"
        Me.cmdNew.UseVisualStyleBackColor = True
        '
        'cmdOpen
        '
        Me.cmdOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOpen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpen.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpen.Location = New System.Drawing.Point(759, 400)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpen.Size = New System.Drawing.Size(80, 27)
        Me.cmdOpen.TabIndex = 3
        Me.cmdOpen.Text = "&Ouvrir"
        Me.cmdOpen.UseVisualStyleBackColor = True
        '
        'lblType
        '
        Me.lblType.BackColor = System.Drawing.SystemColors.Control
        Me.lblType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblType.Location = New System.Drawing.Point(53, 39)
        Me.lblType.Name = "lblType"
        Me.lblType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblType.Size = New System.Drawing.Size(57, 21)
        Me.lblType.TabIndex = 14
        Me.lblType.Text = "&Type :"
        Me.lblType.Visible = False
        '
        'mskType
        '
        Me.mskType.BackColor = System.Drawing.SystemColors.Window
        Me.mskType.BorderStyle = CType(1, Short)
        Me.mskType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskType.FontBold = False
        Me.mskType.FontSize = CType(10, Short)
        Me.mskType.GEnabled = True
        Me.mskType.Location = New System.Drawing.Point(108, 163)
        Me.mskType.Mask = Nothing
        Me.mskType.MaxLength = CType(0, Short)
        Me.mskType.Name = "mskType"
        Me.mskType.PasswordChar = ""
        Me.mskType.PromptInclude = False
        Me.mskType.Size = New System.Drawing.Size(201, 23)
        Me.mskType.TabIndex = 15
        Me.mskType.UpperLower = True
        Me.mskType.Visible = False
        '
        '_SSTab1_TabPage1
        '
        Me._SSTab1_TabPage1.Controls.Add(Me.cmdOverlap)
        Me._SSTab1_TabPage1.Controls.Add(Me.comboCalendar)
        Me._SSTab1_TabPage1.Controls.Add(Me.PanelCalendar)
        Me._SSTab1_TabPage1.Controls.Add(Me.lblView)
        Me._SSTab1_TabPage1.Controls.Add(Me.cmdDayWeek)
        Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        Me._SSTab1_TabPage1.Size = New System.Drawing.Size(1068, 550)
        Me._SSTab1_TabPage1.TabIndex = 1
        Me._SSTab1_TabPage1.Text = "&Périodes tarifaires"
        '
        'cmdOverlap
        '
        Me.cmdOverlap.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOverlap.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOverlap.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOverlap.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOverlap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOverlap.Location = New System.Drawing.Point(836, 23)
        Me.cmdOverlap.Name = "cmdOverlap"
        Me.cmdOverlap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOverlap.Size = New System.Drawing.Size(223, 27)
        Me.cmdOverlap.TabIndex = 23
        Me.cmdOverlap.Text = "C&ontrôle chevauchements"
        Me.cmdOverlap.UseVisualStyleBackColor = True
        '
        'comboCalendar
        '
        Me.comboCalendar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.comboCalendar.BackColor = System.Drawing.SystemColors.Window
        Me.comboCalendar.Cursor = System.Windows.Forms.Cursors.Default
        Me.comboCalendar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboCalendar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboCalendar.ForeColor = System.Drawing.SystemColors.WindowText
        Me.comboCalendar.Location = New System.Drawing.Point(628, 25)
        Me.comboCalendar.Name = "comboCalendar"
        Me.comboCalendar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comboCalendar.Size = New System.Drawing.Size(189, 24)
        Me.comboCalendar.TabIndex = 8
        '
        'PanelCalendar
        '
        Me.PanelCalendar.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelCalendar.Controls.Add(Me.schCalendar)
        Me.PanelCalendar.Location = New System.Drawing.Point(15, 59)
        Me.PanelCalendar.Name = "PanelCalendar"
        Me.PanelCalendar.Size = New System.Drawing.Size(1044, 473)
        Me.PanelCalendar.TabIndex = 24
        '
        'schCalendar
        '
        Me.schCalendar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.schCalendar.Enabled = True
        Me.schCalendar.Location = New System.Drawing.Point(0, 0)
        Me.schCalendar.Name = "schCalendar"
        Me.schCalendar.OcxState = CType(resources.GetObject("schCalendar.OcxState"), System.Windows.Forms.AxHost.State)
        Me.schCalendar.Size = New System.Drawing.Size(1044, 473)
        Me.schCalendar.TabIndex = 9
        '
        'lblView
        '
        Me.lblView.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblView.BackColor = System.Drawing.SystemColors.Control
        Me.lblView.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblView.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblView.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblView.Location = New System.Drawing.Point(582, 28)
        Me.lblView.Name = "lblView"
        Me.lblView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblView.Size = New System.Drawing.Size(45, 17)
        Me.lblView.TabIndex = 7
        Me.lblView.Text = "&Vue :"
        '
        'cmdDayWeek
        '
        Me.cmdDayWeek.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDayWeek.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDayWeek.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDayWeek.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDayWeek.Location = New System.Drawing.Point(15, 23)
        Me.cmdDayWeek.Name = "cmdDayWeek"
        Me.cmdDayWeek.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDayWeek.Size = New System.Drawing.Size(193, 27)
        Me.cmdDayWeek.TabIndex = 6
        Me.cmdDayWeek.Text = "&Jours de semaine"
        Me.cmdDayWeek.UseVisualStyleBackColor = True
        '
        'fraControl
        '
        Me.fraControl.BackColor = System.Drawing.SystemColors.Control
        Me.fraControl.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraControl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraControl.Location = New System.Drawing.Point(597, 71)
        Me.fraControl.Name = "fraControl"
        Me.fraControl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraControl.Size = New System.Drawing.Size(13, 16)
        Me.fraControl.TabIndex = 21
        Me.fraControl.TabStop = False
        Me.fraControl.Text = "Frame1"
        Me.fraControl.Visible = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(918, 656)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Enabled = False
        Me.cmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(832, 656)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(80, 27)
        Me.cmdOk.TabIndex = 2
        Me.cmdOk.Text = "&OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'fraId
        '
        Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraId.BackColor = System.Drawing.SystemColors.Control
        Me.fraId.Controls.Add(Me.lblCompanyCodeValue)
        Me.fraId.Controls.Add(Me.lblCompanyCode)
        Me.fraId.Controls.Add(Me.picCalendar)
        Me.fraId.Controls.Add(Me.lblCodeValue)
        Me.fraId.Controls.Add(Me.lblCode)
        Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraId.Location = New System.Drawing.Point(8, 0)
        Me.fraId.Name = "fraId"
        Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraId.Size = New System.Drawing.Size(1078, 60)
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
        Me.lblCompanyCodeValue.Location = New System.Drawing.Point(378, 27)
        Me.lblCompanyCodeValue.Name = "lblCompanyCodeValue"
        Me.lblCompanyCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyCodeValue.Size = New System.Drawing.Size(77, 21)
        Me.lblCompanyCodeValue.TabIndex = 21
        Me.lblCompanyCodeValue.Text = "CompanyCode"
        '
        'lblCompanyCode
        '
        Me.lblCompanyCode.AutoSize = True
        Me.lblCompanyCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompanyCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompanyCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompanyCode.Location = New System.Drawing.Point(273, 27)
        Me.lblCompanyCode.Name = "lblCompanyCode"
        Me.lblCompanyCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyCode.Size = New System.Drawing.Size(99, 16)
        Me.lblCompanyCode.TabIndex = 20
        Me.lblCompanyCode.Text = "CompanyCode :"
        '
        'picCalendar
        '
        Me.picCalendar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picCalendar.Cursor = System.Windows.Forms.Cursors.Default
        Me.picCalendar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picCalendar.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picCalendar.Image = CType(resources.GetObject("picCalendar.Image"), System.Drawing.Image)
        Me.picCalendar.Location = New System.Drawing.Point(1031, 19)
        Me.picCalendar.Name = "picCalendar"
        Me.picCalendar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picCalendar.Size = New System.Drawing.Size(32, 32)
        Me.picCalendar.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picCalendar.TabIndex = 17
        Me.picCalendar.TabStop = False
        '
        'lblCodeValue
        '
        Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCodeValue.Location = New System.Drawing.Point(98, 28)
        Me.lblCodeValue.Name = "lblCodeValue"
        Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodeValue.Size = New System.Drawing.Size(81, 25)
        Me.lblCodeValue.TabIndex = 19
        Me.lblCodeValue.Text = "WWWWW"
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCode.Location = New System.Drawing.Point(32, 27)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCode.Size = New System.Drawing.Size(46, 16)
        Me.lblCode.TabIndex = 18
        Me.lblCode.Text = "Code :"
        '
        'cmdHole
        '
        Me.cmdHole.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHole.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHole.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHole.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHole.Location = New System.Drawing.Point(775, 57)
        Me.cmdHole.Name = "cmdHole"
        Me.cmdHole.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHole.Size = New System.Drawing.Size(219, 30)
        Me.cmdHole.TabIndex = 23
        Me.cmdHole.Text = "C&ontrôle des vides"
        Me.cmdHole.UseVisualStyleBackColor = False
        Me.cmdHole.Visible = False
        '
        'mdiCalendar
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(1094, 690)
        Me.Controls.Add(Me.cmdHole)
        Me.Controls.Add(Me.fraControl)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.fraId)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MinimumSize = New System.Drawing.Size(773, 488)
        Me.Name = "mdiCalendar"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "mdiCalendar"
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me._SSTab1_TabPage0.PerformLayout()
        CType(Me.GComboPT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frmPT.ResumeLayout(False)
        CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskType, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage1.ResumeLayout(False)
        Me.PanelCalendar.ResumeLayout(False)
        CType(Me.schCalendar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraId.ResumeLayout(False)
        Me.fraId.PerformLayout()
        CType(Me.picCalendar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelCalendar As System.Windows.Forms.Panel
    Public WithEvents GComboPT As GXCombo.GCombo
End Class

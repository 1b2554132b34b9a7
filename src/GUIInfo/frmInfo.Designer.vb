<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInfo
#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInfo))
        Me.ToolTip1 = New System.windows.Forms.ToolTip(components)
        Me.Timer1 = New System.Windows.Forms.Timer(components)
        Me.cmdQuit = New System.windows.Forms.Button
        Me.SSTab1 = New System.windows.Forms.TabControl
        Me._TabActivationKey = New System.Windows.Forms.TabPage
        Me.frmLock = New System.windows.Forms.GroupBox
        Me.fraDongle = New System.windows.Forms.GroupBox
        Me._optDongleType_1 = New System.windows.Forms.RadioButton
        Me._optDongleType_0 = New System.windows.Forms.RadioButton
        Me.txtCompanyID = New System.windows.Forms.TextBox
        Me.txtDongleID = New System.windows.Forms.TextBox
        Me.lblCompanyID = New System.windows.Forms.Label
        Me.lblDongleID = New System.windows.Forms.Label
        Me.lblKey = New System.windows.Forms.TextBox
        Me.lblComment = New System.windows.Forms.Label
        Me.Label2 = New System.windows.Forms.Label
        Me.Label1 = New System.windows.Forms.Label
        Me._TabSoftware = New System.Windows.Forms.TabPage
        Me.lstViewSoftware = New System.Windows.Forms.ListView
        Me.colProperty = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colValue = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.cmdCreateQuickLaunchShorcut = New System.windows.Forms.Button
        Me.cmdSaveAs = New System.windows.Forms.Button
        Me.cmdPrint = New System.windows.Forms.Button
        Me._TabWindows = New System.Windows.Forms.TabPage
        Me.cmdSysInfo = New System.windows.Forms.Button
        Me._TabODBC = New System.Windows.Forms.TabPage
        Me.cmdODBCPanel = New System.windows.Forms.Button
        Me._TabFiles = New System.Windows.Forms.TabPage
        Me.LVFiles = New AxMSComctlLib.AxListView
        Me.TVFiles = New AxMSComctlLib.AxTreeView
        Me.cmdExport = New System.windows.Forms.Button
        Me.chkAll = New System.windows.Forms.CheckBox
        Me._TabLanguage = New System.Windows.Forms.TabPage
        Me.cmdDTAVer = New System.windows.Forms.Button
        Me.cmdRepairServices = New System.windows.Forms.Button
        Me.chkAutomaticUpdate = New System.windows.Forms.CheckBox
        Me.chkNewCashDesk = New System.windows.Forms.CheckBox
        Me.frmLanguage = New System.windows.Forms.GroupBox
        Me.lstLanguage = New System.windows.Forms.ListBox
        Me.optDongleType = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.SSTab1.SuspendLayout()
        Me._TabActivationKey.SuspendLayout()
        Me.frmLock.SuspendLayout()
        Me.fraDongle.SuspendLayout()
        Me._TabSoftware.SuspendLayout()
        Me._TabWindows.SuspendLayout()
        Me._TabODBC.SuspendLayout()
        Me._TabFiles.SuspendLayout()
        CType(Me.LVFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TVFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._TabLanguage.SuspendLayout()
        Me.frmLanguage.SuspendLayout()
        CType(Me.optDongleType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'cmdQuit
        '
        Me.cmdQuit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.right), System.Windows.Forms.AnchorStyles)
        Me.cmdQuit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdQuit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdQuit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdQuit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdQuit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdQuit.Location = New System.Drawing.Point(671, 470)
        Me.cmdQuit.Name = "cmdQuit"
        Me.cmdQuit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdQuit.Size = New System.Drawing.Size(80, 27)
        Me.cmdQuit.TabIndex = 1
        Me.cmdQuit.Text = "&cmdQuit"
        Me.cmdQuit.UseVisualStyleBackColor = True
        '
        'SSTab1
        '
        Me.SSTab1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.right), System.Windows.Forms.AnchorStyles)
        Me.SSTab1.Controls.Add(Me._TabActivationKey)
        Me.SSTab1.Controls.Add(Me._TabSoftware)
        Me.SSTab1.Controls.Add(Me._TabWindows)
        Me.SSTab1.Controls.Add(Me._TabODBC)
        Me.SSTab1.Controls.Add(Me._TabFiles)
        Me.SSTab1.Controls.Add(Me._TabLanguage)
        Me.SSTab1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(8, 8)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 1
        Me.SSTab1.Size = New System.Drawing.Size(743, 454)
        Me.SSTab1.TabIndex = 0
        '
        '_TabActivationKey
        '
        Me._TabActivationKey.BackColor = System.Drawing.SystemColors.Control
        Me._TabActivationKey.Controls.Add(Me.frmLock)
        Me._TabActivationKey.Location = New System.Drawing.Point(4, 22)
        Me._TabActivationKey.Name = "_TabActivationKey"
        Me._TabActivationKey.Size = New System.Drawing.Size(735, 428)
        Me._TabActivationKey.TabIndex = 0
        Me._TabActivationKey.Text = "Activation Key"
        '
        'frmLock
        '
        Me.frmLock.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.right), System.Windows.Forms.AnchorStyles)
        Me.frmLock.BackColor = System.Drawing.SystemColors.Control
        Me.frmLock.Controls.Add(Me.fraDongle)
        Me.frmLock.Controls.Add(Me.lblKey)
        Me.frmLock.Controls.Add(Me.lblComment)
        Me.frmLock.Controls.Add(Me.Label2)
        Me.frmLock.Controls.Add(Me.Label1)
        Me.frmLock.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmLock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmLock.Location = New System.Drawing.Point(16, 16)
        Me.frmLock.Name = "frmLock"
        Me.frmLock.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmLock.Size = New System.Drawing.Size(703, 390)
        Me.frmLock.TabIndex = 2
        Me.frmLock.TabStop = False
        Me.frmLock.Text = "frmLock"
        '
        'fraDongle
        '
        Me.fraDongle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.right), System.Windows.Forms.AnchorStyles)
        Me.fraDongle.BackColor = System.Drawing.SystemColors.Control
        Me.fraDongle.Controls.Add(Me._optDongleType_1)
        Me.fraDongle.Controls.Add(Me._optDongleType_0)
        Me.fraDongle.Controls.Add(Me.txtCompanyID)
        Me.fraDongle.Controls.Add(Me.txtDongleID)
        Me.fraDongle.Controls.Add(Me.lblCompanyID)
        Me.fraDongle.Controls.Add(Me.lblDongleID)
        Me.fraDongle.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraDongle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraDongle.Location = New System.Drawing.Point(0, 333)
        Me.fraDongle.Name = "fraDongle"
        Me.fraDongle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraDongle.Size = New System.Drawing.Size(703, 57)
        Me.fraDongle.TabIndex = 20
        Me.fraDongle.TabStop = False
        Me.fraDongle.Text = "fraDongle"
        Me.fraDongle.Visible = False
        '
        '_optDongleType_1
        '
        Me._optDongleType_1.BackColor = System.Drawing.SystemColors.Control
        Me._optDongleType_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optDongleType_1.Enabled = False
        Me._optDongleType_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optDongleType_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDongleType.SetIndex(Me._optDongleType_1, CType(1, Short))
        Me._optDongleType_1.Location = New System.Drawing.Point(368, 32)
        Me._optDongleType_1.Name = "_optDongleType_1"
        Me._optDongleType_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optDongleType_1.Size = New System.Drawing.Size(161, 17)
        Me._optDongleType_1.TabIndex = 26
        Me._optDongleType_1.Text = "without sale"
        Me._optDongleType_1.UseVisualStyleBackColor = False
        '
        '_optDongleType_0
        '
        Me._optDongleType_0.BackColor = System.Drawing.SystemColors.Control
        Me._optDongleType_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optDongleType_0.Enabled = False
        Me._optDongleType_0.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optDongleType_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDongleType.SetIndex(Me._optDongleType_0, CType(0, Short))
        Me._optDongleType_0.Location = New System.Drawing.Point(368, 16)
        Me._optDongleType_0.Name = "_optDongleType_0"
        Me._optDongleType_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optDongleType_0.Size = New System.Drawing.Size(161, 17)
        Me._optDongleType_0.TabIndex = 25
        Me._optDongleType_0.Text = "with sale"
        Me._optDongleType_0.UseVisualStyleBackColor = False
        '
        'txtCompanyID
        '
        Me.txtCompanyID.AcceptsReturn = True
        Me.txtCompanyID.BackColor = System.Drawing.SystemColors.Window
        Me.txtCompanyID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCompanyID.Enabled = False
        Me.txtCompanyID.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCompanyID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCompanyID.Location = New System.Drawing.Point(312, 24)
        Me.txtCompanyID.MaxLength = 0
        Me.txtCompanyID.Name = "txtCompanyID"
        Me.txtCompanyID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCompanyID.Size = New System.Drawing.Size(41, 22)
        Me.txtCompanyID.TabIndex = 24
        Me.txtCompanyID.Text = "txtCompanyID"
        '
        'txtDongleID
        '
        Me.txtDongleID.AcceptsReturn = True
        Me.txtDongleID.BackColor = System.Drawing.SystemColors.Window
        Me.txtDongleID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDongleID.Enabled = False
        Me.txtDongleID.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDongleID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDongleID.Location = New System.Drawing.Point(104, 24)
        Me.txtDongleID.MaxLength = 0
        Me.txtDongleID.Name = "txtDongleID"
        Me.txtDongleID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDongleID.Size = New System.Drawing.Size(81, 22)
        Me.txtDongleID.TabIndex = 22
        Me.txtDongleID.Text = "txtDongleID"
        '
        'lblCompanyID
        '
        Me.lblCompanyID.BackColor = System.Drawing.Color.Transparent
        Me.lblCompanyID.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompanyID.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompanyID.Location = New System.Drawing.Point(200, 24)
        Me.lblCompanyID.Name = "lblCompanyID"
        Me.lblCompanyID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyID.Size = New System.Drawing.Size(97, 17)
        Me.lblCompanyID.TabIndex = 23
        Me.lblCompanyID.Text = "lblCompanyID"
        '
        'lblDongleID
        '
        Me.lblDongleID.BackColor = System.Drawing.Color.Transparent
        Me.lblDongleID.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDongleID.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDongleID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDongleID.Location = New System.Drawing.Point(8, 24)
        Me.lblDongleID.Name = "lblDongleID"
        Me.lblDongleID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDongleID.Size = New System.Drawing.Size(81, 17)
        Me.lblDongleID.TabIndex = 21
        Me.lblDongleID.Text = "lblDongleID"
        '
        'lblKey
        '
        Me.lblKey.AcceptsReturn = True
        Me.lblKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.right), System.Windows.Forms.AnchorStyles)
        Me.lblKey.BackColor = System.Drawing.SystemColors.Control
        Me.lblKey.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblKey.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.lblKey.Font = New System.Drawing.Font("Courier New", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblKey.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblKey.Location = New System.Drawing.Point(8, 104)
        Me.lblKey.MaxLength = 0
        Me.lblKey.Name = "lblKey"
        Me.lblKey.ReadOnly = True
        Me.lblKey.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblKey.Size = New System.Drawing.Size(687, 42)
        Me.lblKey.TabIndex = 4
        Me.lblKey.Text = "lblKey"
        Me.lblKey.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.lblKey.WordWrap = False
        '
        'lblComment
        '
        Me.lblComment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.right), System.Windows.Forms.AnchorStyles)
        Me.lblComment.BackColor = System.Drawing.SystemColors.Control
        Me.lblComment.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblComment.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblComment.Location = New System.Drawing.Point(8, 32)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblComment.Size = New System.Drawing.Size(687, 33)
        Me.lblComment.TabIndex = 3
        Me.lblComment.Text = "lblComment"
        Me.lblComment.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(693, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(9, 9)
        Me.Label2.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(0, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(9, 9)
        Me.Label1.TabIndex = 5
        '
        '_TabSoftware
        '
        Me._TabSoftware.BackColor = System.Drawing.SystemColors.Control
        Me._TabSoftware.Controls.Add(Me.lstViewSoftware)
        Me._TabSoftware.Controls.Add(Me.cmdCreateQuickLaunchShorcut)
        Me._TabSoftware.Controls.Add(Me.cmdSaveAs)
        Me._TabSoftware.Controls.Add(Me.cmdPrint)
        Me._TabSoftware.Location = New System.Drawing.Point(4, 22)
        Me._TabSoftware.Name = "_TabSoftware"
        Me._TabSoftware.Size = New System.Drawing.Size(735, 428)
        Me._TabSoftware.TabIndex = 1
        Me._TabSoftware.Text = "Software"
        '
        'lstViewSoftware
        '
        Me.lstViewSoftware.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.right), System.Windows.Forms.AnchorStyles)
        Me.lstViewSoftware.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colProperty, Me.colValue})
        Me.lstViewSoftware.FullRowSelect = True
        Me.lstViewSoftware.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstViewSoftware.Location = New System.Drawing.Point(16, 12)
        Me.lstViewSoftware.MultiSelect = False
        Me.lstViewSoftware.Name = "lstViewSoftware"
        Me.lstViewSoftware.Size = New System.Drawing.Size(703, 374)
        Me.lstViewSoftware.TabIndex = 15
        Me.lstViewSoftware.UseCompatibleStateImageBehavior = False
        Me.lstViewSoftware.View = System.Windows.Forms.View.Details
        '
        'colProperty
        '
        Me.colProperty.Text = "Property"
        Me.colProperty.Width = 320
        '
        'colValue
        '
        Me.colValue.Text = "Value"
        Me.colValue.Width = 350
        '
        'cmdCreateQuickLaunchShorcut
        '
        Me.cmdCreateQuickLaunchShorcut.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.right), System.Windows.Forms.AnchorStyles)
        Me.cmdCreateQuickLaunchShorcut.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCreateQuickLaunchShorcut.Location = New System.Drawing.Point(16, 392)
        Me.cmdCreateQuickLaunchShorcut.Name = "cmdCreateQuickLaunchShorcut"
        Me.cmdCreateQuickLaunchShorcut.Size = New System.Drawing.Size(461, 27)
        Me.cmdCreateQuickLaunchShorcut.TabIndex = 10
        Me.cmdCreateQuickLaunchShorcut.Text = "Création raccourci rapport d'incident dans barre de lancement rapide"
        Me.cmdCreateQuickLaunchShorcut.UseVisualStyleBackColor = True
        '
        'cmdSaveAs
        '
        Me.cmdSaveAs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.right), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveAs.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSaveAs.Location = New System.Drawing.Point(604, 392)
        Me.cmdSaveAs.Name = "cmdSaveAs"
        Me.cmdSaveAs.Size = New System.Drawing.Size(115, 27)
        Me.cmdSaveAs.TabIndex = 9
        Me.cmdSaveAs.Text = "Save as"
        Me.cmdSaveAs.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrint.Location = New System.Drawing.Point(483, 392)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(115, 27)
        Me.cmdPrint.TabIndex = 8
        Me.cmdPrint.Text = "Print"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        '_TabWindows
        '
        Me._TabWindows.BackColor = System.Drawing.SystemColors.Control
        Me._TabWindows.Controls.Add(Me.cmdSysInfo)
        Me._TabWindows.Location = New System.Drawing.Point(4, 22)
        Me._TabWindows.Name = "_TabWindows"
        Me._TabWindows.Size = New System.Drawing.Size(735, 428)
        Me._TabWindows.TabIndex = 2
        Me._TabWindows.Text = "Windows"
        '
        'cmdSysInfo
        '
        Me.cmdSysInfo.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdSysInfo.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSysInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSysInfo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSysInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSysInfo.Location = New System.Drawing.Point(264, 200)
        Me.cmdSysInfo.Name = "cmdSysInfo"
        Me.cmdSysInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSysInfo.Size = New System.Drawing.Size(169, 52)
        Me.cmdSysInfo.TabIndex = 10
        Me.cmdSysInfo.Text = "cmdSystemPanel"
        Me.cmdSysInfo.UseVisualStyleBackColor = True
        '
        '_TabODBC
        '
        Me._TabODBC.BackColor = System.Drawing.SystemColors.Control
        Me._TabODBC.Controls.Add(Me.cmdODBCPanel)
        Me._TabODBC.Location = New System.Drawing.Point(4, 22)
        Me._TabODBC.Name = "_TabODBC"
        Me._TabODBC.Size = New System.Drawing.Size(735, 428)
        Me._TabODBC.TabIndex = 3
        Me._TabODBC.Text = "OdBC"
        '
        'cmdODBCPanel
        '
        Me.cmdODBCPanel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdODBCPanel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdODBCPanel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdODBCPanel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdODBCPanel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdODBCPanel.Location = New System.Drawing.Point(264, 200)
        Me.cmdODBCPanel.Name = "cmdODBCPanel"
        Me.cmdODBCPanel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdODBCPanel.Size = New System.Drawing.Size(169, 52)
        Me.cmdODBCPanel.TabIndex = 11
        Me.cmdODBCPanel.Text = "ODBC system"
        Me.cmdODBCPanel.UseVisualStyleBackColor = True
        '
        '_TabFiles
        '
        Me._TabFiles.BackColor = System.Drawing.SystemColors.Control
        Me._TabFiles.Controls.Add(Me.LVFiles)
        Me._TabFiles.Controls.Add(Me.TVFiles)
        Me._TabFiles.Controls.Add(Me.cmdExport)
        Me._TabFiles.Controls.Add(Me.chkAll)
        Me._TabFiles.Location = New System.Drawing.Point(4, 22)
        Me._TabFiles.Name = "_TabFiles"
        Me._TabFiles.Size = New System.Drawing.Size(735, 428)
        Me._TabFiles.TabIndex = 4
        Me._TabFiles.Text = "Files"
        '
        'LVFiles
        '
        Me.LVFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.right), System.Windows.Forms.AnchorStyles)
        Me.LVFiles.Location = New System.Drawing.Point(192, 24)
        Me.LVFiles.Name = "LVFiles"
        Me.LVFiles.OcxState = CType(resources.GetObject("LVFiles.OcxState"), System.Windows.Forms.AxHost.State)
        Me.LVFiles.Size = New System.Drawing.Size(527, 384)
        Me.LVFiles.TabIndex = 15
        '
        'TVFiles
        '
        Me.TVFiles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TVFiles.Location = New System.Drawing.Point(16, 24)
        Me.TVFiles.Name = "TVFiles"
        Me.TVFiles.OcxState = CType(resources.GetObject("TVFiles.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TVFiles.Size = New System.Drawing.Size(169, 350)
        Me.TVFiles.TabIndex = 14
        '
        'cmdExport
        '
        Me.cmdExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdExport.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExport.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExport.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExport.Location = New System.Drawing.Point(88, 381)
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExport.Size = New System.Drawing.Size(97, 27)
        Me.cmdExport.TabIndex = 16
        Me.cmdExport.Text = "cmd&Export"
        Me.cmdExport.UseVisualStyleBackColor = True
        '
        'chkAll
        '
        Me.chkAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAll.BackColor = System.Drawing.SystemColors.Control
        Me.chkAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAll.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAll.Location = New System.Drawing.Point(17, 382)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAll.Size = New System.Drawing.Size(65, 25)
        Me.chkAll.TabIndex = 17
        Me.chkAll.Text = "&All"
        Me.chkAll.UseVisualStyleBackColor = False
        '
        '_TabLanguage
        '
        Me._TabLanguage.BackColor = System.Drawing.SystemColors.Control
        Me._TabLanguage.Controls.Add(Me.cmdDTAVer)
        Me._TabLanguage.Controls.Add(Me.cmdRepairServices)
        Me._TabLanguage.Controls.Add(Me.chkAutomaticUpdate)
        Me._TabLanguage.Controls.Add(Me.chkNewCashDesk)
        Me._TabLanguage.Controls.Add(Me.frmLanguage)
        Me._TabLanguage.Location = New System.Drawing.Point(4, 22)
        Me._TabLanguage.Name = "_TabLanguage"
        Me._TabLanguage.Size = New System.Drawing.Size(735, 428)
        Me._TabLanguage.TabIndex = 5
        Me._TabLanguage.Text = "Language"
        '
        'cmdDTAVer
        '
        Me.cmdDTAVer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.right), System.Windows.Forms.AnchorStyles)
        Me.cmdDTAVer.Location = New System.Drawing.Point(539, 397)
        Me.cmdDTAVer.Name = "cmdDTAVer"
        Me.cmdDTAVer.Size = New System.Drawing.Size(174, 23)
        Me.cmdDTAVer.TabIndex = 22
        Me.cmdDTAVer.Text = "Change DTA to 8"
        Me.cmdDTAVer.UseVisualStyleBackColor = True
        Me.cmdDTAVer.Visible = False
        '
        'cmdRepairServices
        '
        Me.cmdRepairServices.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.right), System.Windows.Forms.AnchorStyles)
        Me.cmdRepairServices.Location = New System.Drawing.Point(539, 368)
        Me.cmdRepairServices.Name = "cmdRepairServices"
        Me.cmdRepairServices.Size = New System.Drawing.Size(174, 23)
        Me.cmdRepairServices.TabIndex = 21
        Me.cmdRepairServices.Text = "Repair Services (GSafe)"
        Me.cmdRepairServices.UseVisualStyleBackColor = True
        Me.cmdRepairServices.Visible = False
        '
        'chkAutomaticUpdate
        '
        Me.chkAutomaticUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAutomaticUpdate.AutoSize = True
        Me.chkAutomaticUpdate.Location = New System.Drawing.Point(17, 400)
        Me.chkAutomaticUpdate.Name = "chkAutomaticUpdate"
        Me.chkAutomaticUpdate.Size = New System.Drawing.Size(131, 20)
        Me.chkAutomaticUpdate.TabIndex = 20
        Me.chkAutomaticUpdate.Text = "Automatic Update"
        Me.chkAutomaticUpdate.UseVisualStyleBackColor = True
        '
        'chkNewCashDesk
        '
        Me.chkNewCashDesk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkNewCashDesk.AutoSize = True
        Me.chkNewCashDesk.Location = New System.Drawing.Point(17, 374)
        Me.chkNewCashDesk.Name = "chkNewCashDesk"
        Me.chkNewCashDesk.Size = New System.Drawing.Size(114, 20)
        Me.chkNewCashDesk.TabIndex = 19
        Me.chkNewCashDesk.Text = "New Cashdesk"
        Me.chkNewCashDesk.UseVisualStyleBackColor = True
        '
        'frmLanguage
        '
        Me.frmLanguage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.right), System.Windows.Forms.AnchorStyles)
        Me.frmLanguage.BackColor = System.Drawing.SystemColors.Control
        Me.frmLanguage.Controls.Add(Me.lstLanguage)
        Me.frmLanguage.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frmLanguage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmLanguage.Location = New System.Drawing.Point(17, 15)
        Me.frmLanguage.Name = "frmLanguage"
        Me.frmLanguage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmLanguage.Size = New System.Drawing.Size(696, 347)
        Me.frmLanguage.TabIndex = 18
        Me.frmLanguage.TabStop = False
        Me.frmLanguage.Text = "frmLanguage"
        '
        'lstLanguage
        '
        Me.lstLanguage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.right), System.Windows.Forms.AnchorStyles)
        Me.lstLanguage.BackColor = System.Drawing.SystemColors.Window
        Me.lstLanguage.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstLanguage.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLanguage.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstLanguage.ItemHeight = 14
        Me.lstLanguage.Location = New System.Drawing.Point(8, 18)
        Me.lstLanguage.Name = "lstLanguage"
        Me.lstLanguage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstLanguage.Size = New System.Drawing.Size(682, 312)
        Me.lstLanguage.TabIndex = 19
        '
        'frmInfo
        '
        Me.AcceptButton = Me.cmdQuit
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdQuit
        Me.ClientSize = New System.Drawing.Size(761, 507)
        Me.Controls.Add(Me.cmdQuit)
        Me.Controls.Add(Me.SSTab1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.Name = "frmInfo"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmInfo"
        Me.SSTab1.ResumeLayout(False)
        Me._TabActivationKey.ResumeLayout(False)
        Me.frmLock.ResumeLayout(False)
        Me.frmLock.PerformLayout()
        Me.fraDongle.ResumeLayout(False)
        Me.fraDongle.PerformLayout()
        Me._TabSoftware.ResumeLayout(False)
        Me._TabWindows.ResumeLayout(False)
        Me._TabODBC.ResumeLayout(False)
        Me._TabFiles.ResumeLayout(False)
        CType(Me.LVFiles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TVFiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me._TabLanguage.ResumeLayout(False)
        Me._TabLanguage.PerformLayout()
        Me.frmLanguage.ResumeLayout(False)
        CType(Me.optDongleType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
    Public WithEvents Timer1 As System.windows.Forms.Timer
    Public WithEvents cmdQuit As System.windows.Forms.Button
    Public WithEvents _optDongleType_1 As System.windows.Forms.RadioButton
    Public WithEvents _optDongleType_0 As System.windows.Forms.RadioButton
    Public WithEvents txtCompanyID As System.windows.Forms.TextBox
    Public WithEvents txtDongleID As System.windows.Forms.TextBox
    Public WithEvents lblCompanyID As System.windows.Forms.Label
    Public WithEvents lblDongleID As System.windows.Forms.Label
    Public WithEvents fraDongle As System.windows.Forms.GroupBox
    Public WithEvents lblKey As System.windows.Forms.TextBox
    Public WithEvents lblComment As System.windows.Forms.Label
    Public WithEvents Label2 As System.windows.Forms.Label
    Public WithEvents Label1 As System.windows.Forms.Label
    Public WithEvents frmLock As System.windows.Forms.GroupBox
    Public WithEvents _TabActivationKey As System.windows.Forms.TabPage
    Public WithEvents _TabSoftware As System.windows.Forms.TabPage
    Public WithEvents cmdSysInfo As System.windows.Forms.Button
    Public WithEvents _TabWindows As System.windows.Forms.TabPage
    Public WithEvents cmdODBCPanel As System.windows.Forms.Button
    Public WithEvents _TabODBC As System.windows.Forms.TabPage
    Public WithEvents LVFiles As AxMSComctlLib.AxListView
    Public WithEvents TVFiles As AxMSComctlLib.AxTreeView
    Public WithEvents cmdExport As System.windows.Forms.Button
    Public WithEvents chkAll As System.windows.Forms.CheckBox
    Public WithEvents _TabFiles As System.windows.Forms.TabPage
    Public WithEvents lstLanguage As System.windows.Forms.ListBox
    Public WithEvents frmLanguage As System.windows.Forms.GroupBox
    Public WithEvents _TabLanguage As System.windows.Forms.TabPage
    Public WithEvents SSTab1 As System.windows.Forms.TabControl
    Public WithEvents optDongleType As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Friend WithEvents cmdSaveAs As System.windows.Forms.Button
    Friend WithEvents chkNewCashDesk As System.windows.Forms.CheckBox
    Friend WithEvents cmdCreateQuickLaunchShorcut As System.windows.Forms.Button
    Friend WithEvents chkAutomaticUpdate As System.windows.Forms.CheckBox
    Public WithEvents lstViewSoftware As System.windows.Forms.ListView
    Friend WithEvents colProperty As System.windows.Forms.ColumnHeader
    Friend WithEvents colValue As System.windows.Forms.ColumnHeader
    Friend WithEvents cmdRepairServices As System.windows.Forms.Button
    Friend WithEvents cmdDTAVer As System.windows.Forms.Button
    Friend WithEvents cmdPrint As System.windows.Forms.Button
End Class

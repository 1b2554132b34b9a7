<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mdiReceipt
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents lblDPrintingFormat As System.Windows.Forms.Label
    Public WithEvents lblDPrintingFormatTicket As System.Windows.Forms.Label
    Public WithEvents lblDSupport As System.Windows.Forms.Label
    Public WithEvents GcmbDSupport As GXComboBox.GComboBox
    Public WithEvents cmdDAdd As System.Windows.Forms.Button
    Public WithEvents cmdDDelete As System.Windows.Forms.Button
    Public WithEvents lstDPrint As System.Windows.Forms.ListBox
    Public WithEvents picDuplicate As System.Windows.Forms.PictureBox
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents lblCSupport As System.Windows.Forms.Label
    Public WithEvents lblCPrintingFormatTicket As System.Windows.Forms.Label
    Public WithEvents lblCPrintingFormat As System.Windows.Forms.Label
    Public WithEvents GcmbCSupport As GXComboBox.GComboBox
    Public WithEvents picCancel As System.Windows.Forms.PictureBox
    Public WithEvents lstCPrint As System.Windows.Forms.ListBox
    Public WithEvents cmdCDelete As System.Windows.Forms.Button
    Public WithEvents cmdCAdd As System.Windows.Forms.Button
    Public WithEvents Picture2 As System.Windows.Forms.PictureBox
    Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents SSTab1 As System.Windows.Forms.TabControl
    Friend WithEvents TDBGridDPrint As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents TDBGridCPrint As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents PanelReceipt As System.Windows.Forms.Panel
    Public WithEvents picReceipt As System.Windows.Forms.PictureBox
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents cmdRAdd As System.Windows.Forms.Button
    Public WithEvents cmdRDelete As System.Windows.Forms.Button
    Public WithEvents lstRPrint As System.Windows.Forms.ListBox
    Public WithEvents GcmbRSupport As GXComboBox.GComboBox
    Public WithEvents Picture3 As System.Windows.Forms.PictureBox
    Public WithEvents lblRPrintingFormat As System.Windows.Forms.Label
    Public WithEvents lblRPrintingFormatTicket As System.Windows.Forms.Label
    Public WithEvents lblRSupport As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents TDBGridRPrint As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiReceipt))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdDAdd = New System.Windows.Forms.Button()
        Me.cmdDDelete = New System.Windows.Forms.Button()
        Me.TDBGridDPrint = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.lblDPrintingFormatTicket = New System.Windows.Forms.Label()
        Me.lblDPrintingFormat = New System.Windows.Forms.Label()
        Me.lstDPrint = New System.Windows.Forms.ListBox()
        Me.lblDSupport = New System.Windows.Forms.Label()
        Me.GcmbDSupport = New GXComboBox.GComboBox()
        Me.picDuplicate = New System.Windows.Forms.PictureBox()
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
        Me.lblCSupport = New System.Windows.Forms.Label()
        Me.GcmbCSupport = New GXComboBox.GComboBox()
        Me.picCancel = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdCAdd = New System.Windows.Forms.Button()
        Me.cmdCDelete = New System.Windows.Forms.Button()
        Me.TDBGridCPrint = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Picture2 = New System.Windows.Forms.PictureBox()
        Me.lblCPrintingFormatTicket = New System.Windows.Forms.Label()
        Me.lstCPrint = New System.Windows.Forms.ListBox()
        Me.lblCPrintingFormat = New System.Windows.Forms.Label()
        Me.PanelReceipt = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdRAdd = New System.Windows.Forms.Button()
        Me.cmdRDelete = New System.Windows.Forms.Button()
        Me.TDBGridRPrint = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.lstRPrint = New System.Windows.Forms.ListBox()
        Me.lblRPrintingFormat = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Picture3 = New System.Windows.Forms.PictureBox()
        Me.lblRPrintingFormatTicket = New System.Windows.Forms.Label()
        Me.picReceipt = New System.Windows.Forms.PictureBox()
        Me.GcmbRSupport = New GXComboBox.GComboBox()
        Me.lblRSupport = New System.Windows.Forms.Label()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        CType(Me.TDBGridDPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GcmbDSupport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDuplicate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage1.SuspendLayout()
        CType(Me.GcmbCSupport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        CType(Me.TDBGridCPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelReceipt.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.TDBGridRPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.Picture3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picReceipt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GcmbRSupport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.SSTab1.Location = New System.Drawing.Point(5, 7)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(880, 523)
        Me.SSTab1.TabIndex = 0
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.TableLayoutPanel3)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblDSupport)
        Me._SSTab1_TabPage0.Controls.Add(Me.GcmbDSupport)
        Me._SSTab1_TabPage0.Controls.Add(Me.picDuplicate)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(872, 497)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "&1 - VentE"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 113.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel4, 1, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.TDBGridDPrint, 0, 3)
        Me.TableLayoutPanel3.Controls.Add(Me.Panel2, 0, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.lblDPrintingFormat, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.lstDPrint, 0, 1)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 49)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 4
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(866, 445)
        Me.TableLayoutPanel3.TabIndex = 32
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 1
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.cmdDAdd, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.cmdDDelete, 0, 1)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(756, 25)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 2
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(107, 194)
        Me.TableLayoutPanel4.TabIndex = 33
        '
        'cmdDAdd
        '
        Me.cmdDAdd.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdDAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDAdd.Enabled = False
        Me.cmdDAdd.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDAdd.Location = New System.Drawing.Point(13, 67)
        Me.cmdDAdd.Name = "cmdDAdd"
        Me.cmdDAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDAdd.Size = New System.Drawing.Size(80, 27)
        Me.cmdDAdd.TabIndex = 4
        Me.cmdDAdd.Text = "A&jouter"
        Me.cmdDAdd.UseVisualStyleBackColor = True
        '
        'cmdDDelete
        '
        Me.cmdDDelete.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdDDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDDelete.Location = New System.Drawing.Point(13, 100)
        Me.cmdDDelete.Name = "cmdDDelete"
        Me.cmdDDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDDelete.Size = New System.Drawing.Size(80, 27)
        Me.cmdDDelete.TabIndex = 5
        Me.cmdDDelete.Text = "&Supprimer"
        Me.cmdDDelete.UseVisualStyleBackColor = True
        '
        'TDBGridDPrint
        '
        Me.TDBGridDPrint.AllowColMove = False
        Me.TDBGridDPrint.AllowSort = False
        Me.TDBGridDPrint.CaptionHeight = 17
        Me.TDBGridDPrint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TDBGridDPrint.ExtendRightColumn = True
        Me.TDBGridDPrint.GroupByCaption = "Drag a column header here to group by that column"
        Me.TDBGridDPrint.Images.Add(CType(resources.GetObject("TDBGridDPrint.Images"), System.Drawing.Image))
        Me.TDBGridDPrint.Location = New System.Drawing.Point(3, 247)
        Me.TDBGridDPrint.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.NoMarquee
        Me.TDBGridDPrint.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.TDBGridDPrint.Name = "TDBGridDPrint"
        Me.TDBGridDPrint.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.TDBGridDPrint.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.TDBGridDPrint.PreviewInfo.ZoomFactor = 75
        Me.TDBGridDPrint.PrintInfo.PageSettings = CType(resources.GetObject("TDBGridDPrint.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.TDBGridDPrint.RowHeight = 15
        Me.TDBGridDPrint.Size = New System.Drawing.Size(747, 195)
        Me.TDBGridDPrint.TabIndex = 7
        Me.TDBGridDPrint.Text = "C1TrueDBGrid1"
        Me.TDBGridDPrint.PropBag = resources.GetString("TDBGridDPrint.PropBag")
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Picture1)
        Me.Panel2.Controls.Add(Me.lblDPrintingFormatTicket)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 225)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(747, 16)
        Me.Panel2.TabIndex = 8
        '
        'Picture1
        '
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
        Me.Picture1.Location = New System.Drawing.Point(3, 0)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(16, 16)
        Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Picture1.TabIndex = 31
        Me.Picture1.TabStop = False
        '
        'lblDPrintingFormatTicket
        '
        Me.lblDPrintingFormatTicket.AutoSize = True
        Me.lblDPrintingFormatTicket.BackColor = System.Drawing.SystemColors.Control
        Me.lblDPrintingFormatTicket.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDPrintingFormatTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDPrintingFormatTicket.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDPrintingFormatTicket.Location = New System.Drawing.Point(25, 1)
        Me.lblDPrintingFormatTicket.Name = "lblDPrintingFormatTicket"
        Me.lblDPrintingFormatTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDPrintingFormatTicket.Size = New System.Drawing.Size(207, 16)
        Me.lblDPrintingFormatTicket.TabIndex = 6
        Me.lblDPrintingFormatTicket.Text = "F&ormats d'impression du titre :"
        '
        'lblDPrintingFormat
        '
        Me.lblDPrintingFormat.AutoSize = True
        Me.lblDPrintingFormat.BackColor = System.Drawing.SystemColors.Control
        Me.lblDPrintingFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDPrintingFormat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDPrintingFormat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDPrintingFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDPrintingFormat.Location = New System.Drawing.Point(3, 0)
        Me.lblDPrintingFormat.Name = "lblDPrintingFormat"
        Me.lblDPrintingFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDPrintingFormat.Size = New System.Drawing.Size(747, 22)
        Me.lblDPrintingFormat.TabIndex = 2
        Me.lblDPrintingFormat.Text = "For&mats d'impression :"
        '
        'lstDPrint
        '
        Me.lstDPrint.BackColor = System.Drawing.SystemColors.Window
        Me.lstDPrint.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstDPrint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstDPrint.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstDPrint.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstDPrint.ItemHeight = 16
        Me.lstDPrint.Location = New System.Drawing.Point(3, 25)
        Me.lstDPrint.Name = "lstDPrint"
        Me.lstDPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstDPrint.Size = New System.Drawing.Size(747, 194)
        Me.lstDPrint.TabIndex = 3
        '
        'lblDSupport
        '
        Me.lblDSupport.AutoSize = True
        Me.lblDSupport.BackColor = System.Drawing.SystemColors.Control
        Me.lblDSupport.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDSupport.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDSupport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDSupport.Location = New System.Drawing.Point(6, 21)
        Me.lblDSupport.Name = "lblDSupport"
        Me.lblDSupport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDSupport.Size = New System.Drawing.Size(62, 16)
        Me.lblDSupport.TabIndex = 0
        Me.lblDSupport.Text = "S&upport :"
        '
        'GcmbDSupport
        '
        Me.GcmbDSupport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcmbDSupport.BackColor = System.Drawing.SystemColors.Window
        Me.GcmbDSupport.FontSize = CType(10, Short)
        Me.GcmbDSupport.GEnabled = True
        Me.GcmbDSupport.Location = New System.Drawing.Point(79, 19)
        Me.GcmbDSupport.Mask = Nothing
        Me.GcmbDSupport.MaxLength = CType(0, Short)
        Me.GcmbDSupport.Name = "GcmbDSupport"
        Me.GcmbDSupport.SelectedIndex = -1
        Me.GcmbDSupport.SelectedItem = Nothing
        Me.GcmbDSupport.Size = New System.Drawing.Size(674, 24)
        Me.GcmbDSupport.TabIndex = 1
        Me.GcmbDSupport.Tabul = True
        Me.GcmbDSupport.TextProportion = 0.16
        Me.GcmbDSupport.UpperLower = False
        Me.GcmbDSupport.VisibleText = True
        '
        'picDuplicate
        '
        Me.picDuplicate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picDuplicate.BackColor = System.Drawing.SystemColors.Control
        Me.picDuplicate.Cursor = System.Windows.Forms.Cursors.Default
        Me.picDuplicate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picDuplicate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picDuplicate.Image = CType(resources.GetObject("picDuplicate.Image"), System.Drawing.Image)
        Me.picDuplicate.Location = New System.Drawing.Point(799, 14)
        Me.picDuplicate.Name = "picDuplicate"
        Me.picDuplicate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picDuplicate.Size = New System.Drawing.Size(32, 32)
        Me.picDuplicate.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picDuplicate.TabIndex = 21
        Me.picDuplicate.TabStop = False
        '
        '_SSTab1_TabPage1
        '
        Me._SSTab1_TabPage1.Controls.Add(Me.lblCSupport)
        Me._SSTab1_TabPage1.Controls.Add(Me.GcmbCSupport)
        Me._SSTab1_TabPage1.Controls.Add(Me.picCancel)
        Me._SSTab1_TabPage1.Controls.Add(Me.TableLayoutPanel5)
        Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        Me._SSTab1_TabPage1.Size = New System.Drawing.Size(717, 396)
        Me._SSTab1_TabPage1.TabIndex = 1
        Me._SSTab1_TabPage1.Text = "&2 - AnnulatioN"
        '
        'lblCSupport
        '
        Me.lblCSupport.AutoSize = True
        Me.lblCSupport.BackColor = System.Drawing.SystemColors.Control
        Me.lblCSupport.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCSupport.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCSupport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCSupport.Location = New System.Drawing.Point(8, 23)
        Me.lblCSupport.Name = "lblCSupport"
        Me.lblCSupport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCSupport.Size = New System.Drawing.Size(62, 16)
        Me.lblCSupport.TabIndex = 0
        Me.lblCSupport.Text = "S&upport :"
        '
        'GcmbCSupport
        '
        Me.GcmbCSupport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcmbCSupport.BackColor = System.Drawing.SystemColors.Window
        Me.GcmbCSupport.FontSize = CType(10, Short)
        Me.GcmbCSupport.GEnabled = True
        Me.GcmbCSupport.Location = New System.Drawing.Point(76, 19)
        Me.GcmbCSupport.Mask = Nothing
        Me.GcmbCSupport.MaxLength = CType(0, Short)
        Me.GcmbCSupport.Name = "GcmbCSupport"
        Me.GcmbCSupport.SelectedIndex = -1
        Me.GcmbCSupport.SelectedItem = Nothing
        Me.GcmbCSupport.Size = New System.Drawing.Size(530, 24)
        Me.GcmbCSupport.TabIndex = 1
        Me.GcmbCSupport.Tabul = True
        Me.GcmbCSupport.TextProportion = 0.16
        Me.GcmbCSupport.UpperLower = False
        Me.GcmbCSupport.VisibleText = True
        '
        'picCancel
        '
        Me.picCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picCancel.BackColor = System.Drawing.SystemColors.Control
        Me.picCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.picCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picCancel.Image = CType(resources.GetObject("picCancel.Image"), System.Drawing.Image)
        Me.picCancel.Location = New System.Drawing.Point(649, 11)
        Me.picCancel.Name = "picCancel"
        Me.picCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picCancel.Size = New System.Drawing.Size(32, 32)
        Me.picCancel.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picCancel.TabIndex = 22
        Me.picCancel.TabStop = False
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel5.ColumnCount = 2
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 105.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.TableLayoutPanel6, 1, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.TDBGridCPrint, 0, 3)
        Me.TableLayoutPanel5.Controls.Add(Me.Panel3, 0, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.lstCPrint, 0, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.lblCPrintingFormat, 0, 0)
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(3, 49)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 4
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(711, 344)
        Me.TableLayoutPanel5.TabIndex = 34
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 1
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.cmdCAdd, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.cmdCDelete, 0, 1)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(609, 25)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 2
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(99, 144)
        Me.TableLayoutPanel6.TabIndex = 35
        '
        'cmdCAdd
        '
        Me.cmdCAdd.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdCAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCAdd.Enabled = False
        Me.cmdCAdd.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCAdd.Location = New System.Drawing.Point(12, 42)
        Me.cmdCAdd.Name = "cmdCAdd"
        Me.cmdCAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCAdd.Size = New System.Drawing.Size(75, 27)
        Me.cmdCAdd.TabIndex = 4
        Me.cmdCAdd.Text = "A&jouter"
        Me.cmdCAdd.UseVisualStyleBackColor = True
        '
        'cmdCDelete
        '
        Me.cmdCDelete.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdCDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCDelete.Location = New System.Drawing.Point(12, 75)
        Me.cmdCDelete.Name = "cmdCDelete"
        Me.cmdCDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCDelete.Size = New System.Drawing.Size(75, 27)
        Me.cmdCDelete.TabIndex = 5
        Me.cmdCDelete.Text = "&Supprimer"
        Me.cmdCDelete.UseVisualStyleBackColor = True
        '
        'TDBGridCPrint
        '
        Me.TDBGridCPrint.AllowColMove = False
        Me.TDBGridCPrint.AllowSort = False
        Me.TDBGridCPrint.CaptionHeight = 17
        Me.TDBGridCPrint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TDBGridCPrint.ExtendRightColumn = True
        Me.TDBGridCPrint.GroupByCaption = "Drag a column header here to group by that column"
        Me.TDBGridCPrint.Images.Add(CType(resources.GetObject("TDBGridCPrint.Images"), System.Drawing.Image))
        Me.TDBGridCPrint.Location = New System.Drawing.Point(3, 197)
        Me.TDBGridCPrint.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.TDBGridCPrint.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.TDBGridCPrint.Name = "TDBGridCPrint"
        Me.TDBGridCPrint.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.TDBGridCPrint.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.TDBGridCPrint.PreviewInfo.ZoomFactor = 75
        Me.TDBGridCPrint.PrintInfo.PageSettings = CType(resources.GetObject("TDBGridCPrint.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.TDBGridCPrint.RowHeight = 15
        Me.TDBGridCPrint.Size = New System.Drawing.Size(600, 144)
        Me.TDBGridCPrint.TabIndex = 7
        Me.TDBGridCPrint.Text = "C1TrueDBGrid1"
        Me.TDBGridCPrint.PropBag = resources.GetString("TDBGridCPrint.PropBag")
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Picture2)
        Me.Panel3.Controls.Add(Me.lblCPrintingFormatTicket)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 175)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(600, 16)
        Me.Panel3.TabIndex = 8
        '
        'Picture2
        '
        Me.Picture2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture2.Image = CType(resources.GetObject("Picture2.Image"), System.Drawing.Image)
        Me.Picture2.Location = New System.Drawing.Point(3, 3)
        Me.Picture2.Name = "Picture2"
        Me.Picture2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture2.Size = New System.Drawing.Size(16, 16)
        Me.Picture2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Picture2.TabIndex = 33
        Me.Picture2.TabStop = False
        '
        'lblCPrintingFormatTicket
        '
        Me.lblCPrintingFormatTicket.AutoSize = True
        Me.lblCPrintingFormatTicket.BackColor = System.Drawing.SystemColors.Control
        Me.lblCPrintingFormatTicket.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCPrintingFormatTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCPrintingFormatTicket.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCPrintingFormatTicket.Location = New System.Drawing.Point(25, 3)
        Me.lblCPrintingFormatTicket.Name = "lblCPrintingFormatTicket"
        Me.lblCPrintingFormatTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCPrintingFormatTicket.Size = New System.Drawing.Size(207, 16)
        Me.lblCPrintingFormatTicket.TabIndex = 6
        Me.lblCPrintingFormatTicket.Text = "F&ormats d'impression du titre :"
        '
        'lstCPrint
        '
        Me.lstCPrint.BackColor = System.Drawing.SystemColors.Window
        Me.lstCPrint.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstCPrint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstCPrint.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstCPrint.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstCPrint.IntegralHeight = False
        Me.lstCPrint.ItemHeight = 16
        Me.lstCPrint.Location = New System.Drawing.Point(3, 25)
        Me.lstCPrint.Name = "lstCPrint"
        Me.lstCPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstCPrint.Size = New System.Drawing.Size(600, 144)
        Me.lstCPrint.TabIndex = 3
        '
        'lblCPrintingFormat
        '
        Me.lblCPrintingFormat.AutoSize = True
        Me.lblCPrintingFormat.BackColor = System.Drawing.SystemColors.Control
        Me.lblCPrintingFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCPrintingFormat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCPrintingFormat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCPrintingFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCPrintingFormat.Location = New System.Drawing.Point(3, 0)
        Me.lblCPrintingFormat.Name = "lblCPrintingFormat"
        Me.lblCPrintingFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCPrintingFormat.Size = New System.Drawing.Size(600, 22)
        Me.lblCPrintingFormat.TabIndex = 2
        Me.lblCPrintingFormat.Text = "For&mats d'impression :"
        '
        'PanelReceipt
        '
        Me.PanelReceipt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelReceipt.Controls.Add(Me.TableLayoutPanel1)
        Me.PanelReceipt.Controls.Add(Me.picReceipt)
        Me.PanelReceipt.Controls.Add(Me.GcmbRSupport)
        Me.PanelReceipt.Controls.Add(Me.lblRSupport)
        Me.PanelReceipt.Location = New System.Drawing.Point(2, -2)
        Me.PanelReceipt.Name = "PanelReceipt"
        Me.PanelReceipt.Size = New System.Drawing.Size(883, 532)
        Me.PanelReceipt.TabIndex = 36
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TDBGridRPrint, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lstRPrint, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblRPrintingFormat, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 2)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 52)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(876, 471)
        Me.TableLayoutPanel1.TabIndex = 48
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.cmdRAdd, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdRDelete, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(769, 23)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(104, 209)
        Me.TableLayoutPanel2.TabIndex = 49
        '
        'cmdRAdd
        '
        Me.cmdRAdd.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdRAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRAdd.Enabled = False
        Me.cmdRAdd.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRAdd.Location = New System.Drawing.Point(11, 74)
        Me.cmdRAdd.Name = "cmdRAdd"
        Me.cmdRAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRAdd.Size = New System.Drawing.Size(81, 27)
        Me.cmdRAdd.TabIndex = 39
        Me.cmdRAdd.Text = "A&jouter"
        Me.cmdRAdd.UseVisualStyleBackColor = True
        '
        'cmdRDelete
        '
        Me.cmdRDelete.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdRDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRDelete.Location = New System.Drawing.Point(11, 107)
        Me.cmdRDelete.Name = "cmdRDelete"
        Me.cmdRDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRDelete.Size = New System.Drawing.Size(81, 27)
        Me.cmdRDelete.TabIndex = 40
        Me.cmdRDelete.Text = "&Supprimer"
        Me.cmdRDelete.UseVisualStyleBackColor = True
        '
        'TDBGridRPrint
        '
        Me.TDBGridRPrint.AllowColMove = False
        Me.TDBGridRPrint.AllowSort = False
        Me.TDBGridRPrint.CaptionHeight = 17
        Me.TDBGridRPrint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TDBGridRPrint.ExtendRightColumn = True
        Me.TDBGridRPrint.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TDBGridRPrint.GroupByCaption = "Drag a column header here to group by that column"
        Me.TDBGridRPrint.Images.Add(CType(resources.GetObject("TDBGridRPrint.Images"), System.Drawing.Image))
        Me.TDBGridRPrint.Location = New System.Drawing.Point(3, 258)
        Me.TDBGridRPrint.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.TDBGridRPrint.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.TDBGridRPrint.Name = "TDBGridRPrint"
        Me.TDBGridRPrint.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.TDBGridRPrint.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.TDBGridRPrint.PreviewInfo.ZoomFactor = 75
        Me.TDBGridRPrint.PrintInfo.PageSettings = CType(resources.GetObject("TDBGridRPrint.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.TDBGridRPrint.RowHeight = 15
        Me.TDBGridRPrint.Size = New System.Drawing.Size(760, 210)
        Me.TDBGridRPrint.TabIndex = 42
        Me.TDBGridRPrint.Text = "C1TrueDBGrid1"
        Me.TDBGridRPrint.PropBag = resources.GetString("TDBGridRPrint.PropBag")
        '
        'lstRPrint
        '
        Me.lstRPrint.BackColor = System.Drawing.SystemColors.Window
        Me.lstRPrint.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstRPrint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstRPrint.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstRPrint.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstRPrint.IntegralHeight = False
        Me.lstRPrint.ItemHeight = 16
        Me.lstRPrint.Location = New System.Drawing.Point(3, 23)
        Me.lstRPrint.Name = "lstRPrint"
        Me.lstRPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstRPrint.Size = New System.Drawing.Size(760, 209)
        Me.lstRPrint.TabIndex = 38
        '
        'lblRPrintingFormat
        '
        Me.lblRPrintingFormat.AutoSize = True
        Me.lblRPrintingFormat.BackColor = System.Drawing.SystemColors.Control
        Me.lblRPrintingFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRPrintingFormat.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRPrintingFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRPrintingFormat.Location = New System.Drawing.Point(3, 0)
        Me.lblRPrintingFormat.Name = "lblRPrintingFormat"
        Me.lblRPrintingFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRPrintingFormat.Size = New System.Drawing.Size(140, 16)
        Me.lblRPrintingFormat.TabIndex = 37
        Me.lblRPrintingFormat.Text = "For&mats d'impression :"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Picture3)
        Me.Panel1.Controls.Add(Me.lblRPrintingFormatTicket)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 238)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(760, 14)
        Me.Panel1.TabIndex = 50
        '
        'Picture3
        '
        Me.Picture3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture3.Image = CType(resources.GetObject("Picture3.Image"), System.Drawing.Image)
        Me.Picture3.Location = New System.Drawing.Point(0, -1)
        Me.Picture3.Name = "Picture3"
        Me.Picture3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture3.Size = New System.Drawing.Size(16, 16)
        Me.Picture3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Picture3.TabIndex = 47
        Me.Picture3.TabStop = False
        '
        'lblRPrintingFormatTicket
        '
        Me.lblRPrintingFormatTicket.AutoSize = True
        Me.lblRPrintingFormatTicket.BackColor = System.Drawing.SystemColors.Control
        Me.lblRPrintingFormatTicket.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRPrintingFormatTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRPrintingFormatTicket.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRPrintingFormatTicket.Location = New System.Drawing.Point(22, -1)
        Me.lblRPrintingFormatTicket.Name = "lblRPrintingFormatTicket"
        Me.lblRPrintingFormatTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRPrintingFormatTicket.Size = New System.Drawing.Size(207, 16)
        Me.lblRPrintingFormatTicket.TabIndex = 41
        Me.lblRPrintingFormatTicket.Text = "F&ormats d'impression du titre :"
        '
        'picReceipt
        '
        Me.picReceipt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picReceipt.BackColor = System.Drawing.SystemColors.Control
        Me.picReceipt.Cursor = System.Windows.Forms.Cursors.Default
        Me.picReceipt.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picReceipt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picReceipt.Image = CType(resources.GetObject("picReceipt.Image"), System.Drawing.Image)
        Me.picReceipt.Location = New System.Drawing.Point(809, 10)
        Me.picReceipt.Name = "picReceipt"
        Me.picReceipt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picReceipt.Size = New System.Drawing.Size(32, 32)
        Me.picReceipt.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picReceipt.TabIndex = 44
        Me.picReceipt.TabStop = False
        '
        'GcmbRSupport
        '
        Me.GcmbRSupport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GcmbRSupport.BackColor = System.Drawing.SystemColors.Window
        Me.GcmbRSupport.FontSize = CType(10, Short)
        Me.GcmbRSupport.GEnabled = True
        Me.GcmbRSupport.Location = New System.Drawing.Point(76, 14)
        Me.GcmbRSupport.Mask = Nothing
        Me.GcmbRSupport.MaxLength = CType(5, Short)
        Me.GcmbRSupport.Name = "GcmbRSupport"
        Me.GcmbRSupport.SelectedIndex = -1
        Me.GcmbRSupport.SelectedItem = Nothing
        Me.GcmbRSupport.Size = New System.Drawing.Size(690, 24)
        Me.GcmbRSupport.TabIndex = 36
        Me.GcmbRSupport.Tabul = True
        Me.GcmbRSupport.TextProportion = 0.16
        Me.GcmbRSupport.UpperLower = False
        Me.GcmbRSupport.VisibleText = True
        '
        'lblRSupport
        '
        Me.lblRSupport.AutoSize = True
        Me.lblRSupport.BackColor = System.Drawing.SystemColors.Control
        Me.lblRSupport.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRSupport.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRSupport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRSupport.Location = New System.Drawing.Point(6, 16)
        Me.lblRSupport.Name = "lblRSupport"
        Me.lblRSupport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRSupport.Size = New System.Drawing.Size(62, 16)
        Me.lblRSupport.TabIndex = 35
        Me.lblRSupport.Text = "S&upport :"
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(620, 541)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(80, 27)
        Me.cmdOk.TabIndex = 43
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
        Me.cmdCancel.Location = New System.Drawing.Point(707, 541)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 45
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
        Me.cmdHelp.Location = New System.Drawing.Point(794, 540)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 46
        Me.cmdHelp.Text = "A&ide"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'mdiReceipt
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(886, 577)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.PanelReceipt)
        Me.Controls.Add(Me.SSTab1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 32)
        Me.Name = "mdiReceipt"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "mdiReceipt"
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me._SSTab1_TabPage0.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        CType(Me.TDBGridDPrint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GcmbDSupport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDuplicate, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage1.ResumeLayout(False)
        Me._SSTab1_TabPage1.PerformLayout()
        CType(Me.GcmbCSupport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCancel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.TableLayoutPanel6.ResumeLayout(False)
        CType(Me.TDBGridCPrint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelReceipt.ResumeLayout(False)
        Me.PanelReceipt.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        CType(Me.TDBGridRPrint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.Picture3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picReceipt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GcmbRSupport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class

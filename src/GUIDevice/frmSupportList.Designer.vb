Option Strict Off
Option Explicit On
Partial Class frmSupportList
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSupportList))
        Me.tabSupports = New System.Windows.Forms.TabControl
        Me._tabPrint = New System.Windows.Forms.TabPage
        Me.tdbgPrintSupport = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me._tabCancel = New System.Windows.Forms.TabPage
        Me.tdbgCancel = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me._tabView = New System.Windows.Forms.TabPage
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.tdbgViewSupport = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.tabSupports.SuspendLayout()
        Me._tabPrint.SuspendLayout()
        CType(Me.tdbgPrintSupport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._tabCancel.SuspendLayout()
        CType(Me.tdbgCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._tabView.SuspendLayout()
        CType(Me.tdbgViewSupport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabSupports
        '
        Me.tabSupports.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabSupports.Controls.Add(Me._tabPrint)
        Me.tabSupports.Controls.Add(Me._tabCancel)
        Me.tabSupports.Controls.Add(Me._tabView)
        Me.tabSupports.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabSupports.ItemSize = New System.Drawing.Size(42, 18)
        Me.tabSupports.Location = New System.Drawing.Point(10, 8)
        Me.tabSupports.Name = "tabSupports"
        Me.tabSupports.SelectedIndex = 1
        Me.tabSupports.Size = New System.Drawing.Size(734, 339)
        Me.tabSupports.TabIndex = 3
        '
        '_tabPrint
        '
        Me._tabPrint.Controls.Add(Me.tdbgPrintSupport)
        Me._tabPrint.Location = New System.Drawing.Point(4, 22)
        Me._tabPrint.Name = "_tabPrint"
        Me._tabPrint.Size = New System.Drawing.Size(726, 313)
        Me._tabPrint.TabIndex = 0
        Me._tabPrint.Text = "Print"
        Me._tabPrint.UseVisualStyleBackColor = True
        '
        'tdbgPrintSupport
        '
        Me.tdbgPrintSupport.AllowColMove = False
        Me.tdbgPrintSupport.AllowColSelect = False
        Me.tdbgPrintSupport.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.tdbgPrintSupport.AllowSort = False
        Me.tdbgPrintSupport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tdbgPrintSupport.CaptionHeight = 17
        Me.tdbgPrintSupport.ExtendRightColumn = True
        Me.tdbgPrintSupport.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tdbgPrintSupport.GroupByCaption = "Drag a column header here to group by that column"
        Me.tdbgPrintSupport.Images.Add(CType(resources.GetObject("tdbgPrintSupport.Images"), System.Drawing.Image))
        Me.tdbgPrintSupport.Location = New System.Drawing.Point(11, 7)
        Me.tdbgPrintSupport.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
        Me.tdbgPrintSupport.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.tdbgPrintSupport.Name = "tdbgPrintSupport"
        Me.tdbgPrintSupport.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.tdbgPrintSupport.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.tdbgPrintSupport.PreviewInfo.ZoomFactor = 75.0R
        Me.tdbgPrintSupport.PrintInfo.PageSettings = CType(resources.GetObject("tdbgPrintSupport.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.tdbgPrintSupport.RecordSelectors = False
        Me.tdbgPrintSupport.RowHeight = 15
        Me.tdbgPrintSupport.Size = New System.Drawing.Size(704, 297)
        Me.tdbgPrintSupport.TabIndex = 4
        Me.tdbgPrintSupport.PropBag = resources.GetString("tdbgPrintSupport.PropBag")
        '
        '_tabCancel
        '
        Me._tabCancel.Controls.Add(Me.tdbgCancel)
        Me._tabCancel.Location = New System.Drawing.Point(4, 22)
        Me._tabCancel.Name = "_tabCancel"
        Me._tabCancel.Padding = New System.Windows.Forms.Padding(3)
        Me._tabCancel.Size = New System.Drawing.Size(726, 313)
        Me._tabCancel.TabIndex = 2
        Me._tabCancel.Text = "Cancel"
        Me._tabCancel.UseVisualStyleBackColor = True
        '
        'tdbgCancel
        '
        Me.tdbgCancel.AllowColMove = False
        Me.tdbgCancel.AllowColSelect = False
        Me.tdbgCancel.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.tdbgCancel.AllowSort = False
        Me.tdbgCancel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tdbgCancel.CaptionHeight = 17
        Me.tdbgCancel.ExtendRightColumn = True
        Me.tdbgCancel.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tdbgCancel.GroupByCaption = "Drag a column header here to group by that column"
        Me.tdbgCancel.Images.Add(CType(resources.GetObject("tdbgCancel.Images"), System.Drawing.Image))
        Me.tdbgCancel.Location = New System.Drawing.Point(11, 8)
        Me.tdbgCancel.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
        Me.tdbgCancel.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.tdbgCancel.Name = "tdbgCancel"
        Me.tdbgCancel.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.tdbgCancel.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.tdbgCancel.PreviewInfo.ZoomFactor = 75.0R
        Me.tdbgCancel.PrintInfo.PageSettings = CType(resources.GetObject("tdbgCancel.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.tdbgCancel.RecordSelectors = False
        Me.tdbgCancel.RowHeight = 15
        Me.tdbgCancel.Size = New System.Drawing.Size(704, 297)
        Me.tdbgCancel.TabIndex = 5
        Me.tdbgCancel.PropBag = resources.GetString("tdbgCancel.PropBag")
        '
        '_tabView
        '
        Me._tabView.Controls.Add(Me.tdbgViewSupport)
        Me._tabView.Location = New System.Drawing.Point(4, 22)
        Me._tabView.Name = "_tabView"
        Me._tabView.Size = New System.Drawing.Size(726, 313)
        Me._tabView.TabIndex = 1
        Me._tabView.Text = "View"
        Me._tabView.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(664, 353)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 2
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(578, 353)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "C&ancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(492, 353)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(80, 27)
        Me.cmdOk.TabIndex = 0
        Me.cmdOk.Text = "&OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'tdbgViewSupport
        '
        Me.tdbgViewSupport.AllowColMove = False
        Me.tdbgViewSupport.AllowColSelect = False
        Me.tdbgViewSupport.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.tdbgViewSupport.AllowSort = False
        Me.tdbgViewSupport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tdbgViewSupport.CaptionHeight = 17
        Me.tdbgViewSupport.ExtendRightColumn = True
        Me.tdbgViewSupport.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tdbgViewSupport.GroupByCaption = "Drag a column header here to group by that column"
        Me.tdbgViewSupport.Images.Add(CType(resources.GetObject("tdbgViewSupport.Images"), System.Drawing.Image))
        Me.tdbgViewSupport.Location = New System.Drawing.Point(11, 8)
        Me.tdbgViewSupport.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
        Me.tdbgViewSupport.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.tdbgViewSupport.Name = "tdbgViewSupport"
        Me.tdbgViewSupport.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.tdbgViewSupport.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.tdbgViewSupport.PreviewInfo.ZoomFactor = 75.0R
        Me.tdbgViewSupport.PrintInfo.PageSettings = CType(resources.GetObject("C1TrueDBGrid1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.tdbgViewSupport.RecordSelectors = False
        Me.tdbgViewSupport.RowHeight = 15
        Me.tdbgViewSupport.Size = New System.Drawing.Size(704, 297)
        Me.tdbgViewSupport.TabIndex = 5
        Me.tdbgViewSupport.PropBag = resources.GetString("tdbgViewSupport.PropBag")
        '
        'frmSupportList
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(752, 390)
        Me.Controls.Add(Me.tabSupports)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(760, 424)
        Me.Name = "frmSupportList"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Liaison support - liste"
        Me.tabSupports.ResumeLayout(False)
        Me._tabPrint.ResumeLayout(False)
        CType(Me.tdbgPrintSupport, System.ComponentModel.ISupportInitialize).EndInit()
        Me._tabCancel.ResumeLayout(False)
        CType(Me.tdbgCancel, System.ComponentModel.ISupportInitialize).EndInit()
        Me._tabView.ResumeLayout(False)
        CType(Me.tdbgViewSupport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

	End Sub
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public WithEvents tdbgPrintSupport As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Public WithEvents _tabPrint As System.Windows.Forms.TabPage
    Public WithEvents _tabView As System.Windows.Forms.TabPage
    Public WithEvents tabSupports As System.Windows.Forms.TabControl
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents _tabCancel As System.Windows.Forms.TabPage
    Public WithEvents tdbgCancel As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Public WithEvents tdbgViewSupport As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Public WithEvents cmdOk As System.Windows.Forms.Button
#End Region 
End Class

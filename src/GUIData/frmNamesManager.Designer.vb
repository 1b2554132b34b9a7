<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNamesManager
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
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
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNamesManager))
Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
Me.cmdCancel = New System.Windows.Forms.Button
Me.cmdOK = New System.Windows.Forms.Button
Me.TDBGrid1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
Me.SuspendLayout()
'
'cmdCancel
'
Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdCancel.Location = New System.Drawing.Point(797, 526)
Me.cmdCancel.Name = "cmdCancel"
Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
Me.cmdCancel.TabIndex = 1
Me.cmdCancel.Text = "&Annuler"
Me.cmdCancel.UseVisualStyleBackColor = True
'
'cmdOK
'
Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdOK.Location = New System.Drawing.Point(707, 526)
Me.cmdOK.Name = "cmdOK"
Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdOK.Size = New System.Drawing.Size(80, 27)
Me.cmdOK.TabIndex = 0
Me.cmdOK.Text = "&OK"
Me.cmdOK.UseVisualStyleBackColor = True
'
'TDBGrid1
'
Me.TDBGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
Me.TDBGrid1.CaptionHeight = 17
Me.TDBGrid1.ExtendRightColumn = True
Me.TDBGrid1.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.TDBGrid1.GroupByCaption = "Drag a column header here to group by that column"
Me.TDBGrid1.Images.Add(CType(resources.GetObject("TDBGrid1.Images"), System.Drawing.Image))
Me.TDBGrid1.Images.Add(CType(resources.GetObject("TDBGrid1.Images1"), System.Drawing.Image))
Me.TDBGrid1.Images.Add(CType(resources.GetObject("TDBGrid1.Images2"), System.Drawing.Image))
Me.TDBGrid1.Images.Add(CType(resources.GetObject("TDBGrid1.Images3"), System.Drawing.Image))
Me.TDBGrid1.Images.Add(CType(resources.GetObject("TDBGrid1.Images4"), System.Drawing.Image))
Me.TDBGrid1.Images.Add(CType(resources.GetObject("TDBGrid1.Images5"), System.Drawing.Image))
Me.TDBGrid1.Images.Add(CType(resources.GetObject("TDBGrid1.Images6"), System.Drawing.Image))
Me.TDBGrid1.Images.Add(CType(resources.GetObject("TDBGrid1.Images7"), System.Drawing.Image))
Me.TDBGrid1.Images.Add(CType(resources.GetObject("TDBGrid1.Images8"), System.Drawing.Image))
Me.TDBGrid1.Location = New System.Drawing.Point(7, 9)
Me.TDBGrid1.Name = "TDBGrid1"
Me.TDBGrid1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
Me.TDBGrid1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
Me.TDBGrid1.PreviewInfo.ZoomFactor = 75
Me.TDBGrid1.PrintInfo.PageSettings = CType(resources.GetObject("TDBGrid1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
Me.TDBGrid1.RowHeight = 15
Me.TDBGrid1.Size = New System.Drawing.Size(870, 511)
Me.TDBGrid1.TabIndex = 9
Me.TDBGrid1.Text = "C1TrueDBGrid1"
Me.TDBGrid1.PropBag = resources.GetString("TDBGrid1.PropBag")
'
'frmNamesManager
'
Me.BackColor = System.Drawing.SystemColors.Control
Me.CancelButton = Me.cmdCancel
Me.ClientSize = New System.Drawing.Size(884, 562)
Me.Controls.Add(Me.TDBGrid1)
Me.Controls.Add(Me.cmdCancel)
Me.Controls.Add(Me.cmdOK)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
Me.Location = New System.Drawing.Point(3, 19)
Me.MaximizeBox = False
Me.MinimizeBox = False
Me.MinimumSize = New System.Drawing.Size(472, 302)
Me.Name = "frmNamesManager"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.ShowInTaskbar = False
Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
Me.Text = "Internationalisation"
CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).EndInit()
Me.ResumeLayout(False)

End Sub
    Friend WithEvents TDBGrid1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
#End Region 
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUnitList
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		InitializeComponent()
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
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUnitList))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdPrint = New System.Windows.Forms.Button
		Me.cmdDelete = New System.Windows.Forms.Button
		Me.cmdNew = New System.Windows.Forms.Button
		Me.cmdClose = New System.Windows.Forms.Button
		Me.cmdOpen = New System.Windows.Forms.Button
		Me.TDBGrid1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
		CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		cmdPrint.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		cmdPrint.BackColor = System.Drawing.SystemColors.Control
		cmdPrint.Cursor = System.Windows.Forms.Cursors.Default
		cmdPrint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		cmdPrint.ForeColor = System.Drawing.SystemColors.ControlText
		cmdPrint.Location = New System.Drawing.Point(711, 526)
		cmdPrint.Name = "cmdPrint"
		cmdPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
		cmdPrint.Size = New System.Drawing.Size(80, 27)
		cmdPrint.TabIndex = 4
		cmdPrint.Text = "&Imprimer"
		cmdPrint.UseVisualStyleBackColor = True
		cmdDelete.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		cmdDelete.BackColor = System.Drawing.SystemColors.Control
		cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
		cmdDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
		cmdDelete.Location = New System.Drawing.Point(625, 526)
		cmdDelete.Name = "cmdDelete"
		cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
		cmdDelete.Size = New System.Drawing.Size(80, 27)
		cmdDelete.TabIndex = 3
		cmdDelete.Text = "&Supprimer"
		cmdDelete.UseVisualStyleBackColor = True
		cmdNew.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		cmdNew.BackColor = System.Drawing.SystemColors.Control
		cmdNew.Cursor = System.Windows.Forms.Cursors.Default
		cmdNew.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		cmdNew.ForeColor = System.Drawing.SystemColors.ControlText
		cmdNew.Location = New System.Drawing.Point(539, 526)
		cmdNew.Name = "cmdNew"
		cmdNew.RightToLeft = System.Windows.Forms.RightToLeft.No
		cmdNew.Size = New System.Drawing.Size(80, 27)
		cmdNew.TabIndex = 2
		cmdNew.Text = "&Nouveau"
		cmdNew.UseVisualStyleBackColor = True
		cmdClose.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		cmdClose.BackColor = System.Drawing.SystemColors.Control
		cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
		cmdClose.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		cmdClose.Location = New System.Drawing.Point(797, 526)
		cmdClose.Name = "cmdClose"
		cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		cmdClose.Size = New System.Drawing.Size(80, 27)
		cmdClose.TabIndex = 5
		cmdClose.Text = "&Fermer"
		cmdClose.UseVisualStyleBackColor = True
		cmdOpen.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		cmdOpen.BackColor = System.Drawing.SystemColors.Control
		cmdOpen.Cursor = System.Windows.Forms.Cursors.Default
		cmdOpen.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		cmdOpen.ForeColor = System.Drawing.SystemColors.ControlText
		cmdOpen.Location = New System.Drawing.Point(453, 526)
		cmdOpen.Name = "cmdOpen"
		cmdOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
		cmdOpen.Size = New System.Drawing.Size(80, 27)
		cmdOpen.TabIndex = 1
		cmdOpen.Text = "&Ouvrir"
		cmdOpen.UseVisualStyleBackColor = True
		Me.TDBGrid1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.TDBGrid1.CaptionHeight = 17
		Me.TDBGrid1.GroupByCaption = "Drag a column header here to group by that column"
		Me.TDBGrid1.Images.Add(CType(resources.GetObject("TDBGrid1.Images"), System.Drawing.Image))
		Me.TDBGrid1.Location = New System.Drawing.Point(6, 3)
		Me.TDBGrid1.Name = "TDBGrid1"
		Me.TDBGrid1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
		Me.TDBGrid1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
		Me.TDBGrid1.PreviewInfo.ZoomFactor = 75
		Me.TDBGrid1.PrintInfo.PageSettings = CType(resources.GetObject("TDBGrid1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
		Me.TDBGrid1.RowHeight = 15
		Me.TDBGrid1.Size = New System.Drawing.Size(871, 512)
		Me.TDBGrid1.TabIndex = 9
		Me.TDBGrid1.Text = "C1TrueDBGrid1"
		Me.TDBGrid1.PropBag = resources.GetString("TDBGrid1.PropBag")
		Me.AcceptButton = Me.cmdOpen
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdClose
		Me.ClientSize = New System.Drawing.Size(884, 562)
		Me.Controls.Add(TDBGrid1)
		Me.Controls.Add(cmdPrint)
		Me.Controls.Add(cmdDelete)
		Me.Controls.Add(cmdNew)
		Me.Controls.Add(cmdClose)
		Me.Controls.Add(cmdOpen)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(705, 480)
		Me.Name = "frmUnitList"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.Text = "Liste des unités de mesure"
		CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
	End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdPrint As System.Windows.Forms.Button
	Public WithEvents cmdDelete As System.Windows.Forms.Button
	Public WithEvents cmdNew As System.Windows.Forms.Button
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents cmdOpen As System.Windows.Forms.Button
    Friend WithEvents TDBGrid1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
#End Region 
End Class

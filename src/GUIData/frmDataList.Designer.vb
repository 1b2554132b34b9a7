<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmDataList
#Region "Windows Form Designer generated code "
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Private components As System.ComponentModel.IContainer
	Public WithEvents lblFilter As System.Windows.Forms.Label
	Public WithEvents mskFilter As System.Windows.Forms.TextBox
	Public WithEvents cmdList As System.Windows.Forms.Button
	Public WithEvents TDBGrid1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	Public WithEvents cmdNew As System.Windows.Forms.Button
	Public WithEvents cmdNewCopy As System.Windows.Forms.Button
	Public WithEvents cmdOpen As System.Windows.Forms.Button
	Public WithEvents cmdDelete As System.Windows.Forms.Button
	Public WithEvents cmdClose As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.lblFilter = New System.Windows.Forms.Label
		Me.mskFilter = New System.Windows.Forms.TextBox
		Me.cmdList = New System.Windows.Forms.Button
		Me.TDBGrid1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
		Me.cmdNew = New System.Windows.Forms.Button
		Me.cmdNewCopy = New System.Windows.Forms.Button
		Me.cmdOpen = New System.Windows.Forms.Button
		Me.cmdDelete = New System.Windows.Forms.Button
		Me.cmdClose = New System.Windows.Forms.Button
		CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'lblFilter
		'
		Me.lblFilter.Location = New System.Drawing.Point(8, 12)
		Me.lblFilter.Name = "lblFilter"
		Me.lblFilter.Size = New System.Drawing.Size(100, 20)
		'
		'mskFilter
		'
		Me.mskFilter.Location = New System.Drawing.Point(110, 9)
		Me.mskFilter.Name = "mskFilter"
		Me.mskFilter.Size = New System.Drawing.Size(120, 20)
		'
		'cmdList
		'
		Me.cmdList.Location = New System.Drawing.Point(240, 7)
		Me.cmdList.Name = "cmdList"
		Me.cmdList.Size = New System.Drawing.Size(85, 25)
		'
		'TDBGrid1
		'
		Me.TDBGrid1.Location = New System.Drawing.Point(8, 40)
		Me.TDBGrid1.Name = "TDBGrid1"
		Me.TDBGrid1.Size = New System.Drawing.Size(520, 380)
		Me.TDBGrid1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		'
		'cmdNew
		'
		Me.cmdNew.Location = New System.Drawing.Point(540, 40)
		Me.cmdNew.Name = "cmdNew"
		Me.cmdNew.Size = New System.Drawing.Size(90, 27)
		Me.cmdNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		'
		'cmdNewCopy
		'
		Me.cmdNewCopy.Location = New System.Drawing.Point(540, 72)
		Me.cmdNewCopy.Name = "cmdNewCopy"
		Me.cmdNewCopy.Size = New System.Drawing.Size(90, 27)
		Me.cmdNewCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		'
		'cmdOpen
		'
		Me.cmdOpen.Location = New System.Drawing.Point(540, 104)
		Me.cmdOpen.Name = "cmdOpen"
		Me.cmdOpen.Size = New System.Drawing.Size(90, 27)
		Me.cmdOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		'
		'cmdDelete
		'
		Me.cmdDelete.Location = New System.Drawing.Point(540, 136)
		Me.cmdDelete.Name = "cmdDelete"
		Me.cmdDelete.Size = New System.Drawing.Size(90, 27)
		Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		'
		'cmdClose
		'
		Me.cmdClose.Location = New System.Drawing.Point(540, 393)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.Size = New System.Drawing.Size(90, 27)
		Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		'
		'frmDataList
		'
		Me.ClientSize = New System.Drawing.Size(640, 430)
		Me.Controls.Add(Me.lblFilter)
		Me.Controls.Add(Me.mskFilter)
		Me.Controls.Add(Me.cmdList)
		Me.Controls.Add(Me.TDBGrid1)
		Me.Controls.Add(Me.cmdNew)
		Me.Controls.Add(Me.cmdNewCopy)
		Me.Controls.Add(Me.cmdOpen)
		Me.Controls.Add(Me.cmdDelete)
		Me.Controls.Add(Me.cmdClose)
		Me.Name = "frmDataList"
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.CancelButton = Me.cmdClose
		CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
End Class

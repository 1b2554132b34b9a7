<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmPaylaterLinearContractList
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
	Public WithEvents cmdClear As System.Windows.Forms.Button
	Public WithEvents GComboContract As GXComboBox.GComboBox
	Public WithEvents CommandList As System.Windows.Forms.Button
	Public WithEvents LabelContract As System.Windows.Forms.Label
	Public WithEvents Frame As System.Windows.Forms.GroupBox
	Public WithEvents cmdOpen As System.Windows.Forms.Button
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents cmdNew As System.Windows.Forms.Button
	Public WithEvents cmdDelete As System.Windows.Forms.Button
	Public WithEvents cmdNewCopy As System.Windows.Forms.Button
	Public WithEvents cmdPrint As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Friend WithEvents TDBGrid1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPaylaterLinearContractList))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Frame = New System.Windows.Forms.GroupBox()
		Me.cmdClear = New System.Windows.Forms.Button()
		Me.GComboContract = New GXComboBox.GComboBox()
		Me.CommandList = New System.Windows.Forms.Button()
		Me.LabelContract = New System.Windows.Forms.Label()
		Me.cmdOpen = New System.Windows.Forms.Button()
		Me.cmdClose = New System.Windows.Forms.Button()
		Me.cmdNew = New System.Windows.Forms.Button()
		Me.cmdDelete = New System.Windows.Forms.Button()
		Me.cmdNewCopy = New System.Windows.Forms.Button()
		Me.cmdPrint = New System.Windows.Forms.Button()
		Me.TDBGrid1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
		Me.Frame.SuspendLayout()
		CType(Me.GComboContract, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Frame
		'
		Me.Frame.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Frame.BackColor = System.Drawing.SystemColors.Control
		Me.Frame.Controls.Add(Me.cmdClear)
		Me.Frame.Controls.Add(Me.GComboContract)
		Me.Frame.Controls.Add(Me.CommandList)
		Me.Frame.Controls.Add(Me.LabelContract)
		Me.Frame.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame.Location = New System.Drawing.Point(8, 0)
		Me.Frame.Name = "Frame"
		Me.Frame.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame.Size = New System.Drawing.Size(864, 66)
		Me.Frame.TabIndex = 0
		Me.Frame.TabStop = False
		Me.Frame.Text = "Frame1"
		Me.Frame.UseCompatibleTextRendering = True
		'
		'cmdClear
		'
		Me.cmdClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdClear.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClear.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClear.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClear.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClear.Location = New System.Drawing.Point(778, 38)
		Me.cmdClear.Name = "cmdClear"
		Me.cmdClear.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClear.Size = New System.Drawing.Size(80, 25)
		Me.cmdClear.TabIndex = 4
		Me.cmdClear.Text = "Effacer"
		Me.cmdClear.UseVisualStyleBackColor = True
		'
		'GComboContract
		'
		Me.GComboContract.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GComboContract.BackColor = System.Drawing.SystemColors.Window
		Me.GComboContract.FontSize = CType(10, Short)
		Me.GComboContract.GEnabled = True
		Me.GComboContract.Location = New System.Drawing.Point(160, 23)
		Me.GComboContract.Mask = Nothing
		Me.GComboContract.MaxLength = CType(5, Short)
		Me.GComboContract.Name = "GComboContract"
		Me.GComboContract.SelectedIndex = -1
		Me.GComboContract.SelectedItem = Nothing
		Me.GComboContract.Size = New System.Drawing.Size(603, 24)
		Me.GComboContract.TabIndex = 2
		Me.GComboContract.Tabul = True
		Me.GComboContract.TextProportion = 0.2
		Me.GComboContract.UpperLower = False
		Me.GComboContract.VisibleText = True
		'
		'CommandList
		'
		Me.CommandList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.CommandList.BackColor = System.Drawing.SystemColors.Control
		Me.CommandList.Cursor = System.Windows.Forms.Cursors.Default
		Me.CommandList.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CommandList.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CommandList.Location = New System.Drawing.Point(778, 12)
		Me.CommandList.Name = "CommandList"
		Me.CommandList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CommandList.Size = New System.Drawing.Size(80, 25)
		Me.CommandList.TabIndex = 3
		Me.CommandList.Text = "Lister"
		Me.CommandList.UseVisualStyleBackColor = True
		'
		'LabelContract
		'
		Me.LabelContract.AutoSize = True
		Me.LabelContract.BackColor = System.Drawing.SystemColors.Control
		Me.LabelContract.Cursor = System.Windows.Forms.Cursors.Default
		Me.LabelContract.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LabelContract.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LabelContract.Location = New System.Drawing.Point(36, 27)
		Me.LabelContract.Name = "LabelContract"
		Me.LabelContract.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.LabelContract.Size = New System.Drawing.Size(45, 16)
		Me.LabelContract.TabIndex = 1
		Me.LabelContract.Text = "Label1"
		'
		'cmdOpen
		'
		Me.cmdOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdOpen.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOpen.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOpen.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOpen.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOpen.Location = New System.Drawing.Point(323, 523)
		Me.cmdOpen.Name = "cmdOpen"
		Me.cmdOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOpen.Size = New System.Drawing.Size(80, 27)
		Me.cmdOpen.TabIndex = 6
		Me.cmdOpen.Text = "&Ouvrir"
		Me.cmdOpen.UseVisualStyleBackColor = True
		'
		'cmdClose
		'
		Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClose.Location = New System.Drawing.Point(792, 523)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.Size = New System.Drawing.Size(80, 27)
		Me.cmdClose.TabIndex = 11
		Me.cmdClose.Text = "&Fermer"
		Me.cmdClose.UseVisualStyleBackColor = True
		'
		'cmdNew
		'
		Me.cmdNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdNew.BackColor = System.Drawing.SystemColors.Control
		Me.cmdNew.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdNew.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdNew.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdNew.Location = New System.Drawing.Point(409, 523)
		Me.cmdNew.Name = "cmdNew"
		Me.cmdNew.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdNew.Size = New System.Drawing.Size(80, 27)
		Me.cmdNew.TabIndex = 7
		Me.cmdNew.Text = "&Nouveau"
		Me.cmdNew.UseVisualStyleBackColor = True
		'
		'cmdDelete
		'
		Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDelete.Location = New System.Drawing.Point(620, 523)
		Me.cmdDelete.Name = "cmdDelete"
		Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDelete.Size = New System.Drawing.Size(80, 27)
		Me.cmdDelete.TabIndex = 9
		Me.cmdDelete.Text = "&Supprimer"
		Me.cmdDelete.UseVisualStyleBackColor = True
		'
		'cmdNewCopy
		'
		Me.cmdNewCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdNewCopy.BackColor = System.Drawing.SystemColors.Control
		Me.cmdNewCopy.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdNewCopy.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdNewCopy.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdNewCopy.Location = New System.Drawing.Point(495, 523)
		Me.cmdNewCopy.Name = "cmdNewCopy"
		Me.cmdNewCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdNewCopy.Size = New System.Drawing.Size(119, 27)
		Me.cmdNewCopy.TabIndex = 8
		Me.cmdNewCopy.Text = "&Créer à partir de"
		Me.cmdNewCopy.UseVisualStyleBackColor = True
		'
		'cmdPrint
		'
		Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdPrint.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPrint.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdPrint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdPrint.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPrint.Location = New System.Drawing.Point(706, 523)
		Me.cmdPrint.Name = "cmdPrint"
		Me.cmdPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPrint.Size = New System.Drawing.Size(80, 27)
		Me.cmdPrint.TabIndex = 10
		Me.cmdPrint.Text = "&Imprimer"
		Me.cmdPrint.UseVisualStyleBackColor = True
		'
		'TDBGrid1
		'
		Me.TDBGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TDBGrid1.CaptionHeight = 17
		Me.TDBGrid1.GroupByCaption = "Drag a column header here to group by that column"
		Me.TDBGrid1.Images.Add(CType(resources.GetObject("TDBGrid1.Images"), System.Drawing.Image))
		Me.TDBGrid1.Location = New System.Drawing.Point(9, 72)
		Me.TDBGrid1.Name = "TDBGrid1"
		Me.TDBGrid1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
		Me.TDBGrid1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
		Me.TDBGrid1.PreviewInfo.ZoomFactor = 75.0R
		Me.TDBGrid1.PrintInfo.PageSettings = CType(resources.GetObject("TDBGrid1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
		Me.TDBGrid1.RowHeight = 15
		Me.TDBGrid1.Size = New System.Drawing.Size(863, 445)
		Me.TDBGrid1.TabIndex = 14
		Me.TDBGrid1.Text = "C1TrueDBGrid1"
		Me.TDBGrid1.PropBag = resources.GetString("TDBGrid1.PropBag")
		'
		'frmPaylaterLinearContractList
		'
		Me.AcceptButton = Me.cmdOpen
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdClose
		Me.ClientSize = New System.Drawing.Size(884, 562)
		Me.Controls.Add(Me.TDBGrid1)
		Me.Controls.Add(Me.Frame)
		Me.Controls.Add(Me.cmdOpen)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.cmdNew)
		Me.Controls.Add(Me.cmdDelete)
		Me.Controls.Add(Me.cmdNewCopy)
		Me.Controls.Add(Me.cmdPrint)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 32)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(705, 480)
		Me.Name = "frmPaylaterLinearContractList"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.Text = "frmPaylaterLinearContractList"
		Me.Frame.ResumeLayout(False)
		Me.Frame.PerformLayout()
		CType(Me.GComboContract, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
	End Sub
#End Region 
End Class

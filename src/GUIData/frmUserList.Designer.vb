Partial Class frmUserList
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
        'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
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
    Public WithEvents cmdClear As System.Windows.Forms.Button
    Public WithEvents CommandList As System.Windows.Forms.Button
    Public WithEvents LabelUser As System.Windows.Forms.Label
    Public WithEvents Frame As System.Windows.Forms.GroupBox
    Public WithEvents cmdNewCopy As System.Windows.Forms.Button
    Public WithEvents cmdOpen As System.Windows.Forms.Button
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents cmdNew As System.Windows.Forms.Button
    Public WithEvents cmdDelete As System.Windows.Forms.Button
    Public WithEvents cmdPrint As System.Windows.Forms.Button
    Public WithEvents GCombo As GXCombo.GCombo
    Friend WithEvents TDBGrid1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserList))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame = New System.Windows.Forms.GroupBox
        Me.cmdClear = New System.Windows.Forms.Button
        Me.CommandList = New System.Windows.Forms.Button
        Me.GCombo = New GXCombo.GCombo
        Me.LabelUser = New System.Windows.Forms.Label
        Me.cmdNewCopy = New System.Windows.Forms.Button
        Me.cmdOpen = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdNew = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdPrint = New System.Windows.Forms.Button
        Me.TDBGrid1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.Frame.SuspendLayout()
        CType(Me.GCombo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Frame
        '
        Me.Frame.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Frame.BackColor = System.Drawing.SystemColors.Control
        Me.Frame.Controls.Add(Me.cmdClear)
        Me.Frame.Controls.Add(Me.CommandList)
        Me.Frame.Controls.Add(Me.GCombo)
        Me.Frame.Controls.Add(Me.LabelUser)
        Me.Frame.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame.Location = New System.Drawing.Point(7, -1)
        Me.Frame.Name = "Frame"
        Me.Frame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame.Size = New System.Drawing.Size(904, 79)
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
        Me.cmdClear.Location = New System.Drawing.Point(813, 45)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClear.Size = New System.Drawing.Size(81, 25)
        Me.cmdClear.TabIndex = 4
        Me.cmdClear.Text = "Effacer"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'CommandList
        '
        Me.CommandList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommandList.BackColor = System.Drawing.SystemColors.Control
        Me.CommandList.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandList.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CommandList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandList.Location = New System.Drawing.Point(813, 15)
        Me.CommandList.Name = "CommandList"
        Me.CommandList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandList.Size = New System.Drawing.Size(81, 25)
        Me.CommandList.TabIndex = 3
        Me.CommandList.Text = "Lister"
        Me.CommandList.UseVisualStyleBackColor = True
        '
        'GCombo
        '
        Me.GCombo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GCombo.BackColor = System.Drawing.SystemColors.Window
        Me.GCombo.BoundColumn = Nothing
        Me.GCombo.BoundText = ""
        Me.GCombo.DSN = Nothing
        Me.GCombo.FontSize = CType(10, Short)
        Me.GCombo.GEnabled = True
        Me.GCombo.ListField = Nothing
        Me.GCombo.Location = New System.Drawing.Point(134, 30)
        Me.GCombo.Mask = Nothing
        Me.GCombo.MaxLength = CType(5, Short)
        Me.GCombo.Name = "GCombo"
        Me.GCombo.SelectedIndex = -1
        Me.GCombo.Size = New System.Drawing.Size(651, 24)
        Me.GCombo.SQL = Nothing
        Me.GCombo.TabIndex = 2
        Me.GCombo.Tabul = True
        Me.GCombo.TextProportion = 0.2
        Me.GCombo.UpperLower = False
        Me.GCombo.VisibleText = True
        '
        'LabelUser
        '
        Me.LabelUser.AutoSize = True
        Me.LabelUser.BackColor = System.Drawing.SystemColors.Control
        Me.LabelUser.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelUser.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelUser.Location = New System.Drawing.Point(14, 34)
        Me.LabelUser.Name = "LabelUser"
        Me.LabelUser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelUser.Size = New System.Drawing.Size(45, 16)
        Me.LabelUser.TabIndex = 1
        Me.LabelUser.Text = "Label1"
        '
        'cmdNewCopy
        '
        Me.cmdNewCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNewCopy.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNewCopy.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNewCopy.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNewCopy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNewCopy.Location = New System.Drawing.Point(533, 526)
        Me.cmdNewCopy.Name = "cmdNewCopy"
        Me.cmdNewCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNewCopy.Size = New System.Drawing.Size(120, 27)
        Me.cmdNewCopy.TabIndex = 8
        Me.cmdNewCopy.Text = "&Créer à partir de"
        Me.cmdNewCopy.UseVisualStyleBackColor = True
        '
        'cmdOpen
        '
        Me.cmdOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOpen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpen.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpen.Location = New System.Drawing.Point(361, 526)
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
        Me.cmdClose.Location = New System.Drawing.Point(830, 526)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(81, 27)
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
        Me.cmdNew.Location = New System.Drawing.Point(447, 526)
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
        Me.cmdDelete.Location = New System.Drawing.Point(659, 526)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(79, 27)
        Me.cmdDelete.TabIndex = 9
        Me.cmdDelete.Text = "&Supprimer"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPrint.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPrint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrint.Location = New System.Drawing.Point(744, 526)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPrint.Size = New System.Drawing.Size(80, 27)
        Me.cmdPrint.TabIndex = 10
        Me.cmdPrint.Text = "&Imprimer"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'TDBGrid1
        '
        Me.TDBGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TDBGrid1.CaptionHeight = 17
        Me.TDBGrid1.GroupByCaption = "Drag a column header here to group by that column"
        Me.TDBGrid1.Images.Add(CType(resources.GetObject("TDBGrid1.Images"), System.Drawing.Image))
        Me.TDBGrid1.Location = New System.Drawing.Point(7, 84)
        Me.TDBGrid1.Name = "TDBGrid1"
        Me.TDBGrid1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.TDBGrid1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.TDBGrid1.PreviewInfo.ZoomFactor = 75
        Me.TDBGrid1.PrintInfo.PageSettings = CType(resources.GetObject("TDBGrid1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.TDBGrid1.RowHeight = 15
        Me.TDBGrid1.Size = New System.Drawing.Size(904, 433)
        Me.TDBGrid1.TabIndex = 12
        Me.TDBGrid1.Text = "C1TrueDBGrid1"
        Me.TDBGrid1.PropBag = resources.GetString("TDBGrid1.PropBag")
        '
        'frmUserList
        '
        Me.AcceptButton = Me.cmdOpen
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(924, 562)
        Me.Controls.Add(Me.TDBGrid1)
        Me.Controls.Add(Me.Frame)
        Me.Controls.Add(Me.cmdNewCopy)
        Me.Controls.Add(Me.cmdOpen)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdNew)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdPrint)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 32)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(705, 480)
        Me.Name = "frmUserList"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "frmUserList"
        Me.Frame.ResumeLayout(False)
        Me.Frame.PerformLayout()
        CType(Me.GCombo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmParamTicketList
#Region "Windows Form Designer generated code "
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmParamTicketList))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.fraList = New System.Windows.Forms.GroupBox
		Me.cmdClean = New System.Windows.Forms.Button
		Me.cmdList = New System.Windows.Forms.Button
		Me.mskCode = New GXMask.GMask
		Me.mskMinUnit = New GXMask.GMask
		Me.mskMaxUnit = New GXMask.GMask
		Me.GComboPG = New GXComboBox.GComboBox
		Me.lblTicket = New System.Windows.Forms.Label
		Me.cmdOpen = New System.Windows.Forms.Button
		Me.cmdClose = New System.Windows.Forms.Button
		Me.cmdNew = New System.Windows.Forms.Button
		Me.cmdDelete = New System.Windows.Forms.Button
		Me.cmdNewCopy = New System.Windows.Forms.Button
		Me.cmdPrint = New System.Windows.Forms.Button
		Me.TDBGrid1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
		Me.fraList.SuspendLayout()
		CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskMinUnit, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskMaxUnit, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GComboPG, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'fraList
		'
		Me.fraList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraList.BackColor = System.Drawing.SystemColors.Control
		Me.fraList.Controls.Add(Me.cmdClean)
		Me.fraList.Controls.Add(Me.cmdList)
		Me.fraList.Controls.Add(Me.mskCode)
		Me.fraList.Controls.Add(Me.mskMinUnit)
		Me.fraList.Controls.Add(Me.mskMaxUnit)
		Me.fraList.Controls.Add(Me.GComboPG)
		Me.fraList.Controls.Add(Me.lblTicket)
		Me.fraList.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraList.Location = New System.Drawing.Point(7, 4)
		Me.fraList.Name = "fraList"
		Me.fraList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraList.Size = New System.Drawing.Size(872, 69)
		Me.fraList.TabIndex = 0
		Me.fraList.TabStop = False
		Me.fraList.Text = "Critères"
		Me.fraList.UseCompatibleTextRendering = True
		'
		'cmdClean
		'
		Me.cmdClean.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdClean.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClean.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClean.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClean.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClean.Location = New System.Drawing.Point(786, 40)
		Me.cmdClean.Name = "cmdClean"
		Me.cmdClean.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClean.Size = New System.Drawing.Size(81, 24)
		Me.cmdClean.TabIndex = 7
		Me.cmdClean.Text = "Effacer"
		Me.cmdClean.UseVisualStyleBackColor = True
		'
		'cmdList
		'
		Me.cmdList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdList.BackColor = System.Drawing.SystemColors.Control
		Me.cmdList.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdList.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdList.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdList.Location = New System.Drawing.Point(786, 14)
		Me.cmdList.Name = "cmdList"
		Me.cmdList.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdList.Size = New System.Drawing.Size(81, 24)
		Me.cmdList.TabIndex = 6
		Me.cmdList.Text = "Lister"
		Me.cmdList.UseVisualStyleBackColor = True
		'
		'mskCode
		'
		Me.mskCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.mskCode.BorderStyle = 1
		Me.mskCode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskCode.FontBold = False
		Me.mskCode.FontSize = 10
		Me.mskCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.mskCode.GEnabled = True
		Me.mskCode.Location = New System.Drawing.Point(579, 27)
		Me.mskCode.Mask = Nothing
		Me.mskCode.MaxLength = 5
		Me.mskCode.Name = "mskCode"
		Me.mskCode.PasswordChar = Nothing
		Me.mskCode.PromptInclude = False
		Me.mskCode.Size = New System.Drawing.Size(76, 23)
		Me.mskCode.TabIndex = 2
		Me.mskCode.UpperLower = False
		'
		'mskMinUnit
		'
		Me.mskMinUnit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskMinUnit.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.mskMinUnit.BorderStyle = 1
		Me.mskMinUnit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskMinUnit.FontBold = False
		Me.mskMinUnit.FontSize = 10
		Me.mskMinUnit.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.mskMinUnit.GEnabled = True
		Me.mskMinUnit.Location = New System.Drawing.Point(661, 27)
		Me.mskMinUnit.Mask = "99"
		Me.mskMinUnit.MaxLength = 0
		Me.mskMinUnit.Name = "mskMinUnit"
		Me.mskMinUnit.PasswordChar = Nothing
		Me.mskMinUnit.PromptInclude = False
		Me.mskMinUnit.Size = New System.Drawing.Size(38, 23)
		Me.mskMinUnit.TabIndex = 3
		Me.mskMinUnit.UpperLower = False
		'
		'mskMaxUnit
		'
		Me.mskMaxUnit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskMaxUnit.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.mskMaxUnit.BorderStyle = 1
		Me.mskMaxUnit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskMaxUnit.FontBold = False
		Me.mskMaxUnit.FontSize = 10
		Me.mskMaxUnit.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.mskMaxUnit.GEnabled = True
		Me.mskMaxUnit.Location = New System.Drawing.Point(721, 27)
		Me.mskMaxUnit.Mask = "99"
		Me.mskMaxUnit.MaxLength = 0
		Me.mskMaxUnit.Name = "mskMaxUnit"
		Me.mskMaxUnit.PasswordChar = Nothing
		Me.mskMaxUnit.PromptInclude = False
		Me.mskMaxUnit.Size = New System.Drawing.Size(38, 23)
		Me.mskMaxUnit.TabIndex = 5
		Me.mskMaxUnit.UpperLower = False
		'
		'GComboPG
		'
		Me.GComboPG.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GComboPG.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.GComboPG.FontSize = Short.Parse("10")
		Me.GComboPG.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.GComboPG.GEnabled = True
		Me.GComboPG.Location = New System.Drawing.Point(20, 26)
		Me.GComboPG.Mask = Nothing
		Me.GComboPG.MaxLength = 5
		Me.GComboPG.Name = "GComboPG"
		Me.GComboPG.SelectedIndex = -1
		Me.GComboPG.SelectedItem = Nothing
		Me.GComboPG.Size = New System.Drawing.Size(529, 24)
		Me.GComboPG.TabIndex = 1
		Me.GComboPG.Tabul = True
		Me.GComboPG.TextProportion = 0.2
		Me.GComboPG.UpperLower = False
		Me.GComboPG.VisibleText = True
		'
		'lblTicket
		'
		Me.lblTicket.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblTicket.AutoSize = True
		Me.lblTicket.BackColor = System.Drawing.SystemColors.Control
		Me.lblTicket.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTicket.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTicket.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTicket.Location = New System.Drawing.Point(701, 26)
		Me.lblTicket.Name = "lblTicket"
		Me.lblTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTicket.Size = New System.Drawing.Size(22, 23)
		Me.lblTicket.TabIndex = 4
		Me.lblTicket.Text = ".."
		'
		'cmdOpen
		'
		Me.cmdOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdOpen.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOpen.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOpen.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOpen.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOpen.Location = New System.Drawing.Point(317, 519)
		Me.cmdOpen.Name = "cmdOpen"
		Me.cmdOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOpen.Size = New System.Drawing.Size(80, 27)
		Me.cmdOpen.TabIndex = 9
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
		Me.cmdClose.Location = New System.Drawing.Point(795, 519)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.Size = New System.Drawing.Size(80, 27)
		Me.cmdClose.TabIndex = 14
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
		Me.cmdNew.Location = New System.Drawing.Point(403, 519)
		Me.cmdNew.Name = "cmdNew"
		Me.cmdNew.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdNew.Size = New System.Drawing.Size(80, 27)
		Me.cmdNew.TabIndex = 10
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
		Me.cmdDelete.Location = New System.Drawing.Point(623, 519)
		Me.cmdDelete.Name = "cmdDelete"
		Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDelete.Size = New System.Drawing.Size(80, 27)
		Me.cmdDelete.TabIndex = 12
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
		Me.cmdNewCopy.Location = New System.Drawing.Point(489, 519)
		Me.cmdNewCopy.Name = "cmdNewCopy"
		Me.cmdNewCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdNewCopy.Size = New System.Drawing.Size(128, 27)
		Me.cmdNewCopy.TabIndex = 11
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
		Me.cmdPrint.Location = New System.Drawing.Point(709, 519)
		Me.cmdPrint.Name = "cmdPrint"
		Me.cmdPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPrint.Size = New System.Drawing.Size(80, 27)
		Me.cmdPrint.TabIndex = 13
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
		Me.TDBGrid1.Location = New System.Drawing.Point(8, 81)
		Me.TDBGrid1.Name = "TDBGrid1"
		Me.TDBGrid1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
		Me.TDBGrid1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
		Me.TDBGrid1.PreviewInfo.ZoomFactor = 75
		Me.TDBGrid1.PrintInfo.PageSettings = CType(resources.GetObject("TDBGrid1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
		Me.TDBGrid1.RowHeight = 15
		Me.TDBGrid1.Size = New System.Drawing.Size(867, 430)
		Me.TDBGrid1.TabIndex = 15
		Me.TDBGrid1.Text = "C1TrueDBGrid1"
		Me.TDBGrid1.PropBag = resources.GetString("TDBGrid1.PropBag")
		'
		'frmParamTicketList
		'
		Me.AcceptButton = Me.cmdOpen
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdClose
		Me.ClientSize = New System.Drawing.Size(884, 562)
		Me.Controls.Add(Me.TDBGrid1)
		Me.Controls.Add(Me.fraList)
		Me.Controls.Add(Me.cmdOpen)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.cmdNew)
		Me.Controls.Add(Me.cmdDelete)
		Me.Controls.Add(Me.cmdNewCopy)
		Me.Controls.Add(Me.cmdPrint)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(705, 480)
		Me.Name = "frmParamTicketList"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "frmParamTicketList"
		Me.fraList.ResumeLayout(False)
		Me.fraList.PerformLayout()
		CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskMinUnit, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskMaxUnit, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GComboPG, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.TDBGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents cmdClean As System.Windows.Forms.Button
	Public WithEvents cmdList As System.Windows.Forms.Button
	Public WithEvents mskCode As GXMask.GMask
	Public WithEvents mskMinUnit As GXMask.GMask
	Public WithEvents mskMaxUnit As GXMask.GMask
	Public WithEvents GComboPG As GXComboBox.GComboBox
	Dim components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents lblTicket As System.Windows.Forms.Label
	Public WithEvents fraList As System.Windows.Forms.GroupBox
	Public WithEvents cmdOpen As System.Windows.Forms.Button
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents cmdNew As System.Windows.Forms.Button
	Public WithEvents cmdDelete As System.Windows.Forms.Button
	Public WithEvents cmdNewCopy As System.Windows.Forms.Button
	Public WithEvents cmdPrint As System.Windows.Forms.Button
	Friend WithEvents TDBGrid1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
#End Region 
End Class

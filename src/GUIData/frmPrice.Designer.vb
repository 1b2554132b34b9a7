<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrice
#Region "Windows Form Designer generated code "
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
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrice))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdOK = New System.Windows.Forms.Button
		Me.fraPrice2 = New System.Windows.Forms.GroupBox
		Me.mskMorePrice = New GXNumeric.GNumeric
		Me.mskPrice = New GXNumeric.GNumeric
		Me.lblPrice = New System.Windows.Forms.Label
		Me.lblMorePrice = New System.Windows.Forms.Label
		Me.cmdHelp = New System.Windows.Forms.Button
		Me.cmdClose = New System.Windows.Forms.Button
		Me.GComboTicket = New GXComboBox.GComboBox
		Me.GComboPeriod = New GXComboBox.GComboBox
		Me.GComboPG = New GXComboBox.GComboBox
		Me.lblPriceGroup = New System.Windows.Forms.Label
		Me.lblPeriodType = New System.Windows.Forms.Label
		Me.lblTicket = New System.Windows.Forms.Label
		Me.fraPrice2.SuspendLayout()
		CType(Me.mskMorePrice, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskPrice, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GComboTicket, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GComboPeriod, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GComboPG, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'cmdOK
		'
		Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(623, 523)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(80, 27)
		Me.cmdOK.TabIndex = 7
		Me.cmdOK.Text = "cmdOK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'fraPrice2
		'
		Me.fraPrice2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraPrice2.BackColor = System.Drawing.SystemColors.Control
		Me.fraPrice2.Controls.Add(Me.mskMorePrice)
		Me.fraPrice2.Controls.Add(Me.mskPrice)
		Me.fraPrice2.Controls.Add(Me.lblPrice)
		Me.fraPrice2.Controls.Add(Me.lblMorePrice)
		Me.fraPrice2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraPrice2.Location = New System.Drawing.Point(9, 117)
		Me.fraPrice2.Name = "fraPrice2"
		Me.fraPrice2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraPrice2.Size = New System.Drawing.Size(866, 68)
		Me.fraPrice2.TabIndex = 6
		Me.fraPrice2.TabStop = False
		Me.fraPrice2.Text = "Tarif"
		Me.fraPrice2.UseCompatibleTextRendering = True
		'
		'mskMorePrice
		'
		Me.mskMorePrice.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.mskMorePrice.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskMorePrice.FontSize = CType(10, Short)
		Me.mskMorePrice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.mskMorePrice.GAllowEmpty = True
		Me.mskMorePrice.GEnabled = True
		Me.mskMorePrice.Location = New System.Drawing.Point(390, 27)
		Me.mskMorePrice.Name = "mskMorePrice"
		Me.mskMorePrice.Negative = False
		Me.mskMorePrice.Size = New System.Drawing.Size(110, 23)
		Me.mskMorePrice.TabIndex = 10
		Me.mskMorePrice.ViewFormat = ""
		'
		'mskPrice
		'
		Me.mskPrice.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.mskPrice.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskPrice.FontSize = CType(10, Short)
		Me.mskPrice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.mskPrice.GAllowEmpty = True
		Me.mskPrice.GEnabled = True
		Me.mskPrice.Location = New System.Drawing.Point(132, 25)
		Me.mskPrice.Name = "mskPrice"
		Me.mskPrice.Negative = False
		Me.mskPrice.Size = New System.Drawing.Size(119, 23)
		Me.mskPrice.TabIndex = 8
		Me.mskPrice.ViewFormat = ""
		'
		'lblPrice
		'
		Me.lblPrice.AutoSize = True
		Me.lblPrice.BackColor = System.Drawing.SystemColors.Control
		Me.lblPrice.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPrice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPrice.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPrice.Location = New System.Drawing.Point(19, 31)
		Me.lblPrice.Name = "lblPrice"
		Me.lblPrice.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPrice.Size = New System.Drawing.Size(38, 16)
		Me.lblPrice.TabIndex = 7
		Me.lblPrice.Text = "&Prix :"
		'
		'lblMorePrice
		'
		Me.lblMorePrice.AutoSize = True
		Me.lblMorePrice.BackColor = System.Drawing.SystemColors.Control
		Me.lblMorePrice.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMorePrice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMorePrice.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMorePrice.Location = New System.Drawing.Point(290, 32)
		Me.lblMorePrice.Name = "lblMorePrice"
		Me.lblMorePrice.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMorePrice.Size = New System.Drawing.Size(88, 16)
		Me.lblMorePrice.TabIndex = 9
		Me.lblMorePrice.Text = "Pr&olongation :"
		'
		'cmdHelp
		'
		Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdHelp.Location = New System.Drawing.Point(795, 523)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
		Me.cmdHelp.TabIndex = 9
		Me.cmdHelp.Text = "A&ide"
		Me.cmdHelp.UseVisualStyleBackColor = True
		'
		'cmdClose
		'
		Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClose.Location = New System.Drawing.Point(709, 523)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.Size = New System.Drawing.Size(80, 27)
		Me.cmdClose.TabIndex = 8
		Me.cmdClose.Text = "&Fermer"
		Me.cmdClose.UseVisualStyleBackColor = True
		'
		'GComboTicket
		'
		Me.GComboTicket.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GComboTicket.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.GComboTicket.FontSize = CType(10, Short)
		Me.GComboTicket.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.GComboTicket.GEnabled = True
		Me.GComboTicket.Location = New System.Drawing.Point(145, 78)
		Me.GComboTicket.Mask = Nothing
		Me.GComboTicket.MaxLength = CType(7, Short)
		Me.GComboTicket.Name = "GComboTicket"
		Me.GComboTicket.SelectedIndex = -1
		Me.GComboTicket.SelectedItem = Nothing
		Me.GComboTicket.Size = New System.Drawing.Size(730, 27)
		Me.GComboTicket.TabIndex = 5
		Me.GComboTicket.Tabul = True
		Me.GComboTicket.TextProportion = 0.2
		Me.GComboTicket.UpperLower = False
		Me.GComboTicket.VisibleText = True
		'
		'GComboPeriod
		'
		Me.GComboPeriod.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GComboPeriod.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.GComboPeriod.FontSize = CType(10, Short)
		Me.GComboPeriod.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.GComboPeriod.GEnabled = True
		Me.GComboPeriod.Location = New System.Drawing.Point(145, 43)
		Me.GComboPeriod.Mask = Nothing
		Me.GComboPeriod.MaxLength = CType(0, Short)
		Me.GComboPeriod.Name = "GComboPeriod"
		Me.GComboPeriod.SelectedIndex = -1
		Me.GComboPeriod.SelectedItem = Nothing
		Me.GComboPeriod.Size = New System.Drawing.Size(730, 27)
		Me.GComboPeriod.TabIndex = 3
		Me.GComboPeriod.Tabul = True
		Me.GComboPeriod.TextProportion = 0.2
		Me.GComboPeriod.UpperLower = False
		Me.GComboPeriod.VisibleText = True
		'
		'GComboPG
		'
		Me.GComboPG.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GComboPG.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.GComboPG.FontSize = CType(10, Short)
		Me.GComboPG.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.GComboPG.GEnabled = True
		Me.GComboPG.Location = New System.Drawing.Point(145, 11)
		Me.GComboPG.Mask = Nothing
		Me.GComboPG.MaxLength = CType(0, Short)
		Me.GComboPG.Name = "GComboPG"
		Me.GComboPG.SelectedIndex = -1
		Me.GComboPG.SelectedItem = Nothing
		Me.GComboPG.Size = New System.Drawing.Size(730, 27)
		Me.GComboPG.TabIndex = 1
		Me.GComboPG.Tabul = True
		Me.GComboPG.TextProportion = 0.2
		Me.GComboPG.UpperLower = False
		Me.GComboPG.VisibleText = True
		'
		'lblPriceGroup
		'
		Me.lblPriceGroup.AutoSize = True
		Me.lblPriceGroup.BackColor = System.Drawing.SystemColors.Control
		Me.lblPriceGroup.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPriceGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPriceGroup.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPriceGroup.Location = New System.Drawing.Point(21, 15)
		Me.lblPriceGroup.Name = "lblPriceGroup"
		Me.lblPriceGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPriceGroup.Size = New System.Drawing.Size(107, 16)
		Me.lblPriceGroup.TabIndex = 0
		Me.lblPriceGroup.Text = "&Groupe Tarifaire:"
		'
		'lblPeriodType
		'
		Me.lblPeriodType.AutoSize = True
		Me.lblPeriodType.BackColor = System.Drawing.SystemColors.Control
		Me.lblPeriodType.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPeriodType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPeriodType.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPeriodType.Location = New System.Drawing.Point(21, 48)
		Me.lblPeriodType.Name = "lblPeriodType"
		Me.lblPeriodType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPeriodType.Size = New System.Drawing.Size(113, 16)
		Me.lblPeriodType.TabIndex = 2
		Me.lblPeriodType.Text = "Périod&e Tarifaire :"
		'
		'lblTicket
		'
		Me.lblTicket.AutoSize = True
		Me.lblTicket.BackColor = System.Drawing.SystemColors.Control
		Me.lblTicket.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTicket.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTicket.Location = New System.Drawing.Point(21, 83)
		Me.lblTicket.Name = "lblTicket"
		Me.lblTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTicket.Size = New System.Drawing.Size(44, 16)
		Me.lblTicket.TabIndex = 4
		Me.lblTicket.Text = "&Titre :"
		'
		'frmPrice
		'
		Me.AcceptButton = Me.cmdOK
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdClose
		Me.ClientSize = New System.Drawing.Size(884, 562)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.fraPrice2)
		Me.Controls.Add(Me.cmdHelp)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.GComboTicket)
		Me.Controls.Add(Me.GComboPeriod)
		Me.Controls.Add(Me.GComboPG)
		Me.Controls.Add(Me.lblPriceGroup)
		Me.Controls.Add(Me.lblPeriodType)
		Me.Controls.Add(Me.lblTicket)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(542, 271)
		Me.Name = "frmPrice"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Tarif"
		Me.fraPrice2.ResumeLayout(False)
		Me.fraPrice2.PerformLayout()
		CType(Me.mskMorePrice, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskPrice, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GComboTicket, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GComboPeriod, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GComboPG, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents mskMorePrice As GXNumeric.GNumeric
	Public WithEvents mskPrice As GXNumeric.GNumeric
	Public WithEvents lblPrice As System.Windows.Forms.Label
	Public WithEvents lblMorePrice As System.Windows.Forms.Label
	Public WithEvents fraPrice2 As System.Windows.Forms.GroupBox
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents GComboTicket As GXComboBox.GComboBox
	Public WithEvents GComboPeriod As GXComboBox.GComboBox
	Public WithEvents GComboPG As GXComboBox.GComboBox
	Public WithEvents lblPriceGroup As System.Windows.Forms.Label
	Public WithEvents lblPeriodType As System.Windows.Forms.Label
	Public WithEvents lblTicket As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
#End Region 
End Class

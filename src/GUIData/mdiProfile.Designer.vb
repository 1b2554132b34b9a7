Partial Class mdiProfile
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiProfile))
		Me.cmdOk = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdHelp = New System.Windows.Forms.Button
		Me.fraId = New System.Windows.Forms.GroupBox
		Me.picProfile = New System.Windows.Forms.PictureBox
		Me.lblCode = New System.Windows.Forms.Label
		Me.lblCodeValue = New System.Windows.Forms.Label
		Me.ImageList1 = New AxMSComctlLib.AxImageList
		Me.TreeView = New AxMSComctlLib.AxTreeView
		Me.lbllabel = New System.Windows.Forms.Label
		Me.mskLabel = New GXMask.GMask
		Me.fraId.SuspendLayout()
		CType(Me.picProfile, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ImageList1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.TreeView, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOk.Enabled = False
		Me.cmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOk.Location = New System.Drawing.Point(743, 627)
		Me.cmdOk.Name = "cmdOk"
		Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOk.Size = New System.Drawing.Size(80, 27)
		Me.cmdOk.TabIndex = 4
		Me.cmdOk.Text = "&OK"
		Me.cmdOk.UseVisualStyleBackColor = True
		Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(830, 627)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
		Me.cmdCancel.TabIndex = 5
		Me.cmdCancel.Text = "&Annuler"
		Me.cmdCancel.UseVisualStyleBackColor = True
		Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdHelp.Location = New System.Drawing.Point(917, 627)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
		Me.cmdHelp.TabIndex = 6
		Me.cmdHelp.Text = "A&ide"
		Me.cmdHelp.UseVisualStyleBackColor = True
		Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraId.BackColor = System.Drawing.SystemColors.Control
		Me.fraId.Controls.Add(Me.picProfile)
		Me.fraId.Controls.Add(Me.lblCode)
		Me.fraId.Controls.Add(Me.lblCodeValue)
		Me.fraId.Controls.Add(Me.ImageList1)
		Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraId.Location = New System.Drawing.Point(5, 1)
		Me.fraId.Name = "fraId"
		Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraId.Size = New System.Drawing.Size(993, 65)
		Me.fraId.TabIndex = 0
		Me.fraId.TabStop = False
		Me.fraId.Text = "Identification"
		Me.fraId.UseCompatibleTextRendering = True
		Me.picProfile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.picProfile.BackColor = System.Drawing.SystemColors.Control
		Me.picProfile.Cursor = System.Windows.Forms.Cursors.Default
		Me.picProfile.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picProfile.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picProfile.Image = CType(resources.GetObject("picProfile.Image"), System.Drawing.Image)
		Me.picProfile.Location = New System.Drawing.Point(953, 22)
		Me.picProfile.Name = "picProfile"
		Me.picProfile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picProfile.Size = New System.Drawing.Size(32, 32)
		Me.picProfile.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.picProfile.TabIndex = 33
		Me.picProfile.TabStop = False
		Me.lblCode.AutoSize = True
		Me.lblCode.BackColor = System.Drawing.SystemColors.Control
		Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCode.Location = New System.Drawing.Point(13, 30)
		Me.lblCode.Name = "lblCode"
		Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCode.Size = New System.Drawing.Size(46, 16)
		Me.lblCode.TabIndex = 1
		Me.lblCode.Text = "Code :"
		Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
		Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblCodeValue.Location = New System.Drawing.Point(116, 30)
		Me.lblCodeValue.Name = "lblCodeValue"
		Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCodeValue.Size = New System.Drawing.Size(81, 16)
		Me.lblCodeValue.TabIndex = 2
		Me.lblCodeValue.Text = "Label2"
		Me.ImageList1.Enabled = True
		Me.ImageList1.Location = New System.Drawing.Point(0, 30)
		Me.ImageList1.Name = "ImageList1"
		Me.ImageList1.OcxState = CType(resources.GetObject("ImageList1.OcxState"), System.Windows.Forms.AxHost.State)
		Me.ImageList1.Size = New System.Drawing.Size(38, 38)
		Me.ImageList1.TabIndex = 0
		Me.TreeView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TreeView.Location = New System.Drawing.Point(21, 122)
		Me.TreeView.Name = "TreeView"
		Me.TreeView.OcxState = CType(resources.GetObject("TreeView.OcxState"), System.Windows.Forms.AxHost.State)
		Me.TreeView.Size = New System.Drawing.Size(969, 499)
		Me.TreeView.TabIndex = 3
		Me.lbllabel.AutoSize = True
		Me.lbllabel.BackColor = System.Drawing.SystemColors.Control
		Me.lbllabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.lbllabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbllabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lbllabel.Location = New System.Drawing.Point(18, 84)
		Me.lbllabel.Name = "lbllabel"
		Me.lbllabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lbllabel.Size = New System.Drawing.Size(43, 16)
		Me.lbllabel.TabIndex = 1
		Me.lbllabel.Text = "Nom :"
		Me.mskLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskLabel.BackColor = System.Drawing.SystemColors.Window
		Me.mskLabel.BorderStyle = 1
		Me.mskLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskLabel.FontBold = False
		Me.mskLabel.FontSize = 10
		Me.mskLabel.GEnabled = True
		Me.mskLabel.Location = New System.Drawing.Point(124, 81)
		Me.mskLabel.Mask = Nothing
		Me.mskLabel.MaxLength = 32
		Me.mskLabel.Name = "mskLabel"
		Me.mskLabel.PasswordChar = Nothing
		Me.mskLabel.PromptInclude = False
		Me.mskLabel.Size = New System.Drawing.Size(866, 23)
		Me.mskLabel.TabIndex = 2
		Me.mskLabel.UpperLower = True
		Me.AcceptButton = Me.cmdOk
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(1002, 663)
		Me.Controls.Add(Me.TreeView)
		Me.Controls.Add(Me.mskLabel)
		Me.Controls.Add(Me.fraId)
		Me.Controls.Add(Me.lbllabel)
		Me.Controls.Add(Me.cmdOk)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdHelp)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 32)
		Me.Name = "mdiProfile"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "mdiProfile"
		Me.fraId.ResumeLayout(False)
		Me.fraId.PerformLayout()
		CType(Me.picProfile, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ImageList1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.TreeView, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	'UPGRADE_NOTE: Dispose a été mis à niveau pour remplacer Dispose(Boolean). Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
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
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents picProfile As System.Windows.Forms.PictureBox
	Public WithEvents lblCode As System.Windows.Forms.Label
	Public WithEvents lblCodeValue As System.Windows.Forms.Label
	Public WithEvents fraId As System.Windows.Forms.GroupBox
	Public WithEvents lbllabel As System.Windows.Forms.Label
	Public WithEvents TreeView As AxMSComctlLib.AxTreeView
	Public WithEvents mskLabel As GXMask.GMask
	Public WithEvents ImageList1 As AxMSComctlLib.AxImageList
#End Region 
End Class

Partial Class mdiCustomerType
#Region "Windows Form Designer generated code "
	Private components As System.ComponentModel.IContainer
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiCustomerType))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdNamesManager = New System.Windows.Forms.Button
		Me.cmdHelp = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.fraId = New System.Windows.Forms.GroupBox
		Me.lblCompanyCodeValue = New System.Windows.Forms.Label
		Me.lblCompanyCode = New System.Windows.Forms.Label
		Me.picCustomerType = New System.Windows.Forms.PictureBox
		Me.mskCode = New GXMask.GMask
		Me.lblCodeValue = New System.Windows.Forms.Label
		Me.lblCode = New System.Windows.Forms.Label
		Me.mskLabel = New GXMask.GMask
		Me.lblLabel = New System.Windows.Forms.Label
		Me.GmskAgeMin = New GXMask.GMask
		Me.lblAgeMin = New System.Windows.Forms.Label
		Me.lblAgeMax = New System.Windows.Forms.Label
		Me.gmskAgeMax = New GXMask.GMask
		Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
		Me.fraId.SuspendLayout()
		CType(Me.picCustomerType, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GmskAgeMin, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.gmskAgeMax, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TableLayoutPanel1.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdNamesManager
		'
		Me.cmdNamesManager.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdNamesManager.BackColor = System.Drawing.SystemColors.Control
		Me.cmdNamesManager.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdNamesManager.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdNamesManager.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdNamesManager.Image = CType(resources.GetObject("cmdNamesManager.Image"), System.Drawing.Image)
		Me.cmdNamesManager.Location = New System.Drawing.Point(833, 98)
		Me.cmdNamesManager.Name = "cmdNamesManager"
		Me.cmdNamesManager.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdNamesManager.Size = New System.Drawing.Size(25, 25)
		Me.cmdNamesManager.TabIndex = 3
		Me.cmdNamesManager.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdNamesManager.UseVisualStyleBackColor = True
		'
		'cmdHelp
		'
		Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdHelp.Location = New System.Drawing.Point(780, 355)
		Me.cmdHelp.Name = "cmdHelp"
		Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
		Me.cmdHelp.TabIndex = 8
		Me.cmdHelp.Text = "A&ide"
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
		Me.cmdCancel.Location = New System.Drawing.Point(693, 354)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
		Me.cmdCancel.TabIndex = 7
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
		Me.cmdOK.Location = New System.Drawing.Point(606, 354)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(80, 27)
		Me.cmdOK.TabIndex = 6
		Me.cmdOK.Text = "&OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'fraId
		'
		Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraId.BackColor = System.Drawing.SystemColors.Control
		Me.fraId.Controls.Add(Me.lblCompanyCodeValue)
		Me.fraId.Controls.Add(Me.lblCompanyCode)
		Me.fraId.Controls.Add(Me.picCustomerType)
		Me.fraId.Controls.Add(Me.mskCode)
		Me.fraId.Controls.Add(Me.lblCodeValue)
		Me.fraId.Controls.Add(Me.lblCode)
		Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraId.Location = New System.Drawing.Point(11, 12)
		Me.fraId.Name = "fraId"
		Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraId.Size = New System.Drawing.Size(849, 65)
		Me.fraId.TabIndex = 0
		Me.fraId.TabStop = False
		Me.fraId.Text = "Identification"
		Me.fraId.UseCompatibleTextRendering = True
		'
		'lblCompanyCodeValue
		'
		Me.lblCompanyCodeValue.BackColor = System.Drawing.SystemColors.Control
		Me.lblCompanyCodeValue.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCompanyCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCompanyCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Int32), CType(CType(0, Byte), Int32), CType(CType(128, Byte), Int32))
		Me.lblCompanyCodeValue.Location = New System.Drawing.Point(324, 28)
		Me.lblCompanyCodeValue.Name = "lblCompanyCodeValue"
		Me.lblCompanyCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCompanyCodeValue.Size = New System.Drawing.Size(77, 16)
		Me.lblCompanyCodeValue.TabIndex = 4
		Me.lblCompanyCodeValue.Text = "CompanyCode"
		'
		'lblCompanyCode
		'
		Me.lblCompanyCode.AutoSize = True
		Me.lblCompanyCode.BackColor = System.Drawing.SystemColors.Control
		Me.lblCompanyCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCompanyCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCompanyCode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCompanyCode.Location = New System.Drawing.Point(230, 28)
		Me.lblCompanyCode.Name = "lblCompanyCode"
		Me.lblCompanyCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCompanyCode.Size = New System.Drawing.Size(99, 16)
		Me.lblCompanyCode.TabIndex = 3
		Me.lblCompanyCode.Text = "CompanyCode :"
		'
		'picCustomerType
		'
		Me.picCustomerType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.picCustomerType.Cursor = System.Windows.Forms.Cursors.Default
		Me.picCustomerType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picCustomerType.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picCustomerType.Image = CType(resources.GetObject("picCustomerType.Image"), System.Drawing.Image)
		Me.picCustomerType.Location = New System.Drawing.Point(805, 18)
		Me.picCustomerType.Name = "picCustomerType"
		Me.picCustomerType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picCustomerType.Size = New System.Drawing.Size(37, 37)
		Me.picCustomerType.TabIndex = 7
		Me.picCustomerType.TabStop = False
		'
		'mskCode
		'
		Me.mskCode.BackColor = System.Drawing.SystemColors.Window
		Me.mskCode.BorderStyle = 1
		Me.mskCode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskCode.FontBold = False
		Me.mskCode.FontSize = 10
		Me.mskCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Int32), CType(CType(0, Byte), Int32), CType(CType(128, Byte), Int32))
		Me.mskCode.GEnabled = True
		Me.mskCode.Location = New System.Drawing.Point(110, 26)
		Me.mskCode.Mask = "A"
		Me.mskCode.MaxLength = 0s
		Me.mskCode.Name = "mskCode"
		Me.mskCode.PasswordChar = Nothing
		Me.mskCode.PromptInclude = False
		Me.mskCode.Size = New System.Drawing.Size(87, 23)
		Me.mskCode.TabIndex = 1
		Me.mskCode.UpperLower = False
		'
		'lblCodeValue
		'
		Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
		Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Int32), CType(CType(0, Byte), Int32), CType(CType(128, Byte), Int32))
		Me.lblCodeValue.Location = New System.Drawing.Point(107, 28)
		Me.lblCodeValue.Name = "lblCodeValue"
		Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCodeValue.Size = New System.Drawing.Size(64, 21)
		Me.lblCodeValue.TabIndex = 2
		Me.lblCodeValue.Text = "code"
		'
		'lblCode
		'
		Me.lblCode.AutoSize = True
		Me.lblCode.BackColor = System.Drawing.SystemColors.Control
		Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCode.Location = New System.Drawing.Point(13, 28)
		Me.lblCode.Name = "lblCode"
		Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCode.Size = New System.Drawing.Size(46, 16)
		Me.lblCode.TabIndex = 0
		Me.lblCode.Text = "&Code :"
		'
		'mskLabel
		'
		Me.mskLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.mskLabel.BackColor = System.Drawing.SystemColors.Window
		Me.mskLabel.BorderStyle = 1
		Me.mskLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskLabel.FontBold = False
		Me.mskLabel.FontSize = 10
		Me.mskLabel.GEnabled = True
		Me.mskLabel.Location = New System.Drawing.Point(121, 99)
		Me.mskLabel.Mask = Nothing
		Me.mskLabel.MaxLength = 64s
		Me.mskLabel.Name = "mskLabel"
		Me.mskLabel.PasswordChar = Nothing
		Me.mskLabel.PromptInclude = False
		Me.mskLabel.Size = New System.Drawing.Size(703, 23)
		Me.mskLabel.TabIndex = 2
		Me.mskLabel.UpperLower = True
		'
		'lblLabel
		'
		Me.lblLabel.AutoSize = True
		Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLabel.Location = New System.Drawing.Point(24, 102)
		Me.lblLabel.Name = "lblLabel"
		Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabel.Size = New System.Drawing.Size(53, 16)
		Me.lblLabel.TabIndex = 1
		Me.lblLabel.Text = "&Libellé :"
		'
		'GmskAgeMin
		'
		Me.GmskAgeMin.BackColor = System.Drawing.SystemColors.Window
		Me.GmskAgeMin.BorderStyle = 1
		Me.GmskAgeMin.Dock = System.Windows.Forms.DockStyle.Fill
		Me.GmskAgeMin.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GmskAgeMin.FontBold = False
		Me.GmskAgeMin.FontSize = 10
		Me.GmskAgeMin.GEnabled = True
		Me.GmskAgeMin.Location = New System.Drawing.Point(101, 3)
		Me.GmskAgeMin.Mask = "999"
		Me.GmskAgeMin.MaxLength = 0s
		Me.GmskAgeMin.Name = "GmskAgeMin"
		Me.GmskAgeMin.PasswordChar = Nothing
		Me.GmskAgeMin.PromptInclude = True
		Me.GmskAgeMin.Size = New System.Drawing.Size(284, 23)
		Me.GmskAgeMin.TabIndex = 9
		Me.GmskAgeMin.UpperLower = True
		'
		'lblAgeMin
		'
		Me.lblAgeMin.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.lblAgeMin.AutoSize = True
		Me.lblAgeMin.Location = New System.Drawing.Point(3, 6)
		Me.lblAgeMin.Name = "lblAgeMin"
		Me.lblAgeMin.Size = New System.Drawing.Size(63, 16)
		Me.lblAgeMin.TabIndex = 4
		Me.lblAgeMin.Text = "Age Min :"
		'
		'lblAgeMax
		'
		Me.lblAgeMax.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.lblAgeMax.Location = New System.Drawing.Point(391, 6)
		Me.lblAgeMax.Name = "lblAgeMax"
		Me.lblAgeMax.Size = New System.Drawing.Size(99, 16)
		Me.lblAgeMax.TabIndex = 5
		Me.lblAgeMax.Text = "Age Max :"
		'
		'gmskAgeMax
		'
		Me.gmskAgeMax.BackColor = System.Drawing.SystemColors.Window
		Me.gmskAgeMax.BorderStyle = 1
		Me.gmskAgeMax.Dock = System.Windows.Forms.DockStyle.Fill
		Me.gmskAgeMax.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.gmskAgeMax.FontBold = False
		Me.gmskAgeMax.FontSize = 10
		Me.gmskAgeMax.GEnabled = True
		Me.gmskAgeMax.Location = New System.Drawing.Point(518, 3)
		Me.gmskAgeMax.Mask = "999"
		Me.gmskAgeMax.MaxLength = 0s
		Me.gmskAgeMax.Name = "gmskAgeMax"
		Me.gmskAgeMax.PasswordChar = Nothing
		Me.gmskAgeMax.PromptInclude = True
		Me.gmskAgeMax.Size = New System.Drawing.Size(285, 23)
		Me.gmskAgeMax.TabIndex = 10
		Me.gmskAgeMax.UpperLower = True
		'
		'TableLayoutPanel1
		'
		Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TableLayoutPanel1.ColumnCount = 4
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 98.0!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 127.0!))
		Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanel1.Controls.Add(Me.lblAgeMin, 0, 0)
		Me.TableLayoutPanel1.Controls.Add(Me.gmskAgeMax, 3, 0)
		Me.TableLayoutPanel1.Controls.Add(Me.GmskAgeMin, 1, 0)
		Me.TableLayoutPanel1.Controls.Add(Me.lblAgeMax, 2, 0)
		Me.TableLayoutPanel1.Location = New System.Drawing.Point(20, 149)
		Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
		Me.TableLayoutPanel1.RowCount = 1
		Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.TableLayoutPanel1.Size = New System.Drawing.Size(806, 29)
		Me.TableLayoutPanel1.TabIndex = 11
		'
		'mdiCustomerType
		'
		Me.AcceptButton = Me.cmdOK
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(871, 392)
		Me.Controls.Add(Me.TableLayoutPanel1)
		Me.Controls.Add(Me.cmdNamesManager)
		Me.Controls.Add(Me.cmdHelp)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.fraId)
		Me.Controls.Add(Me.mskLabel)
		Me.Controls.Add(Me.lblLabel)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 27)
		Me.Name = "mdiCustomerType"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "zzz"
		Me.fraId.ResumeLayout(False)
		Me.fraId.PerformLayout()
		CType(Me.picCustomerType, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GmskAgeMin, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.gmskAgeMax, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TableLayoutPanel1.ResumeLayout(False)
		Me.TableLayoutPanel1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdNamesManager As System.Windows.Forms.Button
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents picCustomerType As System.Windows.Forms.PictureBox
	Public WithEvents mskCode As GXMask.GMask
	Public WithEvents lblCodeValue As System.Windows.Forms.Label
	Public WithEvents lblCode As System.Windows.Forms.Label
	Public WithEvents fraId As System.Windows.Forms.GroupBox
	Public WithEvents mskLabel As GXMask.GMask
	Public WithEvents lblCompanyCodeValue As System.Windows.Forms.Label
	Public WithEvents lblCompanyCode As System.Windows.Forms.Label
	Friend WithEvents GmskAgeMin As GXMask.GMask
	Friend WithEvents lblAgeMin As System.Windows.Forms.Label
	Friend WithEvents lblAgeMax As System.Windows.Forms.Label
	Friend WithEvents gmskAgeMax As GXMask.GMask
	Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
	Public WithEvents lblLabel As System.Windows.Forms.Label
#End Region 
End Class

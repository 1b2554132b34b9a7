Partial Class mdiPrinterDist
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiPrinterDist))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdSearch = New System.Windows.Forms.Button
        Me.txtLocal = New System.Windows.Forms.TextBox
        Me.CmbPrinter = New System.Windows.Forms.ComboBox
        Me.GMaskLib = New GXMask.GMask
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.CmdOk = New System.Windows.Forms.Button
        Me.FraId = New System.Windows.Forms.GroupBox
        Me.Picture1 = New System.Windows.Forms.PictureBox
        Me.lblLocal = New System.Windows.Forms.Label
        Me.lblLocalValue = New System.Windows.Forms.Label
        Me.lblNumero = New System.Windows.Forms.Label
        Me.LblNumDist = New System.Windows.Forms.Label
        Me.LblDrive = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        CType(Me.GMaskLib, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FraId.SuspendLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdSearch
        '
        Me.cmdSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSearch.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSearch.Location = New System.Drawing.Point(460, 120)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSearch.Size = New System.Drawing.Size(37, 23)
        Me.cmdSearch.TabIndex = 8
        Me.cmdSearch.Text = "..."
        Me.cmdSearch.UseVisualStyleBackColor = True
        '
        'txtLocal
        '
        Me.txtLocal.AcceptsReturn = True
        Me.txtLocal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLocal.BackColor = System.Drawing.SystemColors.Window
        Me.txtLocal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLocal.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLocal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLocal.Location = New System.Drawing.Point(137, 120)
        Me.txtLocal.MaxLength = 0
        Me.txtLocal.Name = "txtLocal"
        Me.txtLocal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLocal.Size = New System.Drawing.Size(320, 23)
        Me.txtLocal.TabIndex = 7
        '
        'CmbPrinter
        '
        Me.CmbPrinter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmbPrinter.BackColor = System.Drawing.SystemColors.Window
        Me.CmbPrinter.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmbPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbPrinter.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbPrinter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CmbPrinter.Location = New System.Drawing.Point(137, 152)
        Me.CmbPrinter.Name = "CmbPrinter"
        Me.CmbPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmbPrinter.Size = New System.Drawing.Size(320, 24)
        Me.CmbPrinter.TabIndex = 10
        '
        'GMaskLib
        '
        Me.GMaskLib.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GMaskLib.BackColor = System.Drawing.SystemColors.Window
        Me.GMaskLib.BorderStyle = CType(1, Short)
        Me.GMaskLib.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GMaskLib.FontBold = False
        Me.GMaskLib.FontSize = 10
        Me.GMaskLib.GEnabled = True
        Me.GMaskLib.Location = New System.Drawing.Point(137, 88)
        Me.GMaskLib.Mask = Nothing
        Me.GMaskLib.MaxLength = 32
        Me.GMaskLib.Name = "GMaskLib"
        Me.GMaskLib.PasswordChar = ""
        Me.GMaskLib.PromptInclude = False
        Me.GMaskLib.Size = New System.Drawing.Size(320, 23)
        Me.GMaskLib.TabIndex = 5
        Me.GMaskLib.UpperLower = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(417, 203)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 13
        Me.cmdHelp.Text = "&hELP"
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
        Me.cmdCancel.Location = New System.Drawing.Point(331, 203)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 12
        Me.cmdCancel.Text = "&cANCEL"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'CmdOk
        '
        Me.CmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.CmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdOk.Location = New System.Drawing.Point(245, 203)
        Me.CmdOk.Name = "CmdOk"
        Me.CmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdOk.Size = New System.Drawing.Size(80, 27)
        Me.CmdOk.TabIndex = 11
        Me.CmdOk.Text = "&oK"
        Me.CmdOk.UseVisualStyleBackColor = True
        '
        'FraId
        '
        Me.FraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FraId.BackColor = System.Drawing.SystemColors.Control
        Me.FraId.Controls.Add(Me.Picture1)
        Me.FraId.Controls.Add(Me.lblLocal)
        Me.FraId.Controls.Add(Me.lblLocalValue)
        Me.FraId.Controls.Add(Me.lblNumero)
        Me.FraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FraId.Location = New System.Drawing.Point(13, 0)
        Me.FraId.Name = "FraId"
        Me.FraId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FraId.Size = New System.Drawing.Size(484, 57)
        Me.FraId.TabIndex = 0
        Me.FraId.TabStop = False
        Me.FraId.Text = "Identifiant"
        Me.FraId.UseCompatibleTextRendering = True
        '
        'Picture1
        '
        Me.Picture1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
        Me.Picture1.Location = New System.Drawing.Point(445, 17)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(32, 32)
        Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Picture1.TabIndex = 14
        Me.Picture1.TabStop = False
        '
        'lblLocal
        '
        Me.lblLocal.AutoSize = True
        Me.lblLocal.BackColor = System.Drawing.SystemColors.Control
        Me.lblLocal.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLocal.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLocal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLocal.Location = New System.Drawing.Point(331, 25)
        Me.lblLocal.Name = "lblLocal"
        Me.lblLocal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLocal.Size = New System.Drawing.Size(54, 16)
        Me.lblLocal.TabIndex = 3
        Me.lblLocal.Text = "Distante"
        '
        'lblLocalValue
        '
        Me.lblLocalValue.AutoSize = True
        Me.lblLocalValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblLocalValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLocalValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLocalValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLocalValue.Location = New System.Drawing.Point(128, 25)
        Me.lblLocalValue.Name = "lblLocalValue"
        Me.lblLocalValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLocalValue.Size = New System.Drawing.Size(43, 16)
        Me.lblLocalValue.TabIndex = 2
        Me.lblLocalValue.Text = "value"
        '
        'lblNumero
        '
        Me.lblNumero.AutoSize = True
        Me.lblNumero.BackColor = System.Drawing.SystemColors.Control
        Me.lblNumero.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNumero.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumero.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNumero.Location = New System.Drawing.Point(10, 25)
        Me.lblNumero.Name = "lblNumero"
        Me.lblNumero.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNumero.Size = New System.Drawing.Size(95, 16)
        Me.lblNumero.TabIndex = 1
        Me.lblNumero.Text = "Numero locale:"
        '
        'LblNumDist
        '
        Me.LblNumDist.AutoSize = True
        Me.LblNumDist.BackColor = System.Drawing.SystemColors.Control
        Me.LblNumDist.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblNumDist.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblNumDist.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblNumDist.Location = New System.Drawing.Point(23, 156)
        Me.LblNumDist.Name = "LblNumDist"
        Me.LblNumDist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblNumDist.Size = New System.Drawing.Size(104, 16)
        Me.LblNumDist.TabIndex = 9
        Me.LblNumDist.Text = "Numero distant :"
        '
        'LblDrive
        '
        Me.LblDrive.AutoSize = True
        Me.LblDrive.BackColor = System.Drawing.SystemColors.Control
        Me.LblDrive.Cursor = System.Windows.Forms.Cursors.Default
        Me.LblDrive.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDrive.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblDrive.Location = New System.Drawing.Point(23, 123)
        Me.LblDrive.Name = "LblDrive"
        Me.LblDrive.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LblDrive.Size = New System.Drawing.Size(87, 16)
        Me.LblDrive.TabIndex = 6
        Me.LblDrive.Text = "&Localisation : "
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.BackColor = System.Drawing.SystemColors.Control
        Me.lblName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblName.Location = New System.Drawing.Point(23, 91)
        Me.lblName.Name = "lblName"
        Me.lblName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblName.Size = New System.Drawing.Size(57, 16)
        Me.lblName.TabIndex = 4
        Me.lblName.Text = "Libellé : "
        '
        'mdiPrinterDist
        '
        Me.AcceptButton = Me.CmdOk
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(508, 242)
        Me.Controls.Add(Me.cmdSearch)
        Me.Controls.Add(Me.txtLocal)
        Me.Controls.Add(Me.CmbPrinter)
        Me.Controls.Add(Me.GMaskLib)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.FraId)
        Me.Controls.Add(Me.LblNumDist)
        Me.Controls.Add(Me.LblDrive)
        Me.Controls.Add(Me.lblName)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MinimumSize = New System.Drawing.Size(516, 276)
        Me.Name = "mdiPrinterDist"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Emettrice physique - ouvrir"
        CType(Me.GMaskLib, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FraId.ResumeLayout(False)
        Me.FraId.PerformLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdSearch As System.Windows.Forms.Button
    Public WithEvents txtLocal As System.Windows.Forms.TextBox
	Public WithEvents CmbPrinter As System.Windows.Forms.ComboBox
	Public WithEvents GMaskLib As GXMask.GMask
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents CmdOk As System.Windows.Forms.Button
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	Public WithEvents lblLocal As System.Windows.Forms.Label
	Public WithEvents lblLocalValue As System.Windows.Forms.Label
	Public WithEvents lblNumero As System.Windows.Forms.Label
	Public WithEvents FraId As System.Windows.Forms.GroupBox
	Public WithEvents LblNumDist As System.Windows.Forms.Label
	Public WithEvents LblDrive As System.Windows.Forms.Label
	Public WithEvents lblName As System.Windows.Forms.Label
#End Region 
End Class

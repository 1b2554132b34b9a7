<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWinPrinters
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub

	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWinPrinters))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Picture1 = New System.Windows.Forms.PictureBox
		Me.cmbIWinPrinter = New System.Windows.Forms.ComboBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.lblDefaultPrinterName = New System.Windows.Forms.Label
		Me.lblDefaultPrinter = New System.Windows.Forms.Label
		Me.lblIWinPrinter = New System.Windows.Forms.Label
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.Picture1.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Picture1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
		Me.Picture1.Location = New System.Drawing.Point(485, 8)
		Me.Picture1.Name = "Picture1"
		Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Picture1.Size = New System.Drawing.Size(32, 32)
		Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.Picture1.TabIndex = 6
		Me.Picture1.TabStop = False
		Me.cmbIWinPrinter.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.cmbIWinPrinter.BackColor = System.Drawing.SystemColors.Window
		Me.cmbIWinPrinter.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbIWinPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbIWinPrinter.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbIWinPrinter.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbIWinPrinter.Location = New System.Drawing.Point(206, 65)
		Me.cmbIWinPrinter.Name = "cmbIWinPrinter"
		Me.cmbIWinPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbIWinPrinter.Size = New System.Drawing.Size(311, 24)
		Me.cmbIWinPrinter.TabIndex = 3
		Me.cmdCancel.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(437, 130)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
		Me.cmdCancel.TabIndex = 1
		Me.cmdCancel.Text = "cmdCancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		Me.cmdOK.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(351, 130)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(80, 27)
		Me.cmdOK.TabIndex = 0
		Me.cmdOK.Text = "cmdOK"
		Me.cmdOK.UseVisualStyleBackColor = True
		Me.lblDefaultPrinterName.AutoSize = True
		Me.lblDefaultPrinterName.BackColor = System.Drawing.SystemColors.Control
		Me.lblDefaultPrinterName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDefaultPrinterName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDefaultPrinterName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDefaultPrinterName.Location = New System.Drawing.Point(208, 24)
		Me.lblDefaultPrinterName.Name = "lblDefaultPrinterName"
		Me.lblDefaultPrinterName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDefaultPrinterName.Size = New System.Drawing.Size(149, 16)
		Me.lblDefaultPrinterName.TabIndex = 5
		Me.lblDefaultPrinterName.Text = "lblDefaultPrinterName"
		Me.lblDefaultPrinter.AutoSize = True
		Me.lblDefaultPrinter.BackColor = System.Drawing.SystemColors.Control
		Me.lblDefaultPrinter.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDefaultPrinter.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDefaultPrinter.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDefaultPrinter.Location = New System.Drawing.Point(10, 24)
		Me.lblDefaultPrinter.Name = "lblDefaultPrinter"
		Me.lblDefaultPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDefaultPrinter.Size = New System.Drawing.Size(121, 16)
		Me.lblDefaultPrinter.TabIndex = 4
		Me.lblDefaultPrinter.Text = "lblDefaultWinPrinter"
		Me.lblIWinPrinter.AutoSize = True
		Me.lblIWinPrinter.BackColor = System.Drawing.SystemColors.Control
		Me.lblIWinPrinter.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblIWinPrinter.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblIWinPrinter.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblIWinPrinter.Location = New System.Drawing.Point(10, 69)
		Me.lblIWinPrinter.Name = "lblIWinPrinter"
		Me.lblIWinPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblIWinPrinter.Size = New System.Drawing.Size(109, 16)
		Me.lblIWinPrinter.TabIndex = 2
		Me.lblIWinPrinter.Text = "lblInvoicingPrinter"
		Me.AcceptButton = Me.cmdOK
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(527, 167)
		Me.Controls.Add(Picture1)
		Me.Controls.Add(cmbIWinPrinter)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(cmdOK)
		Me.Controls.Add(lblDefaultPrinterName)
		Me.Controls.Add(lblDefaultPrinter)
		Me.Controls.Add(lblIWinPrinter)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 23)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(535, 201)
		Me.Name = "frmWinPrinters"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "frmWinPrinters"
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	Public WithEvents cmbIWinPrinter As System.Windows.Forms.ComboBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents lblDefaultPrinterName As System.Windows.Forms.Label
	Public WithEvents lblDefaultPrinter As System.Windows.Forms.Label
	Public WithEvents lblIWinPrinter As System.Windows.Forms.Label
#End Region 
End Class

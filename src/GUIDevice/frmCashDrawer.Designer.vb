<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCashDrawer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCashDrawer))
        Me.chkUseCashDrawer = New System.Windows.Forms.CheckBox()
        Me.fraCashDrawer = New System.Windows.Forms.GroupBox()
        Me.cmdTestDrawer = New System.Windows.Forms.Button()
        Me.updPulse = New System.Windows.Forms.NumericUpDown()
        Me.lblPulse = New System.Windows.Forms.Label()
        Me.cmbPrinter = New System.Windows.Forms.ComboBox()
        Me.lblPrinter = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.fraCashDrawer.SuspendLayout()
        CType(Me.updPulse, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkUseCashDrawer
        '
        Me.chkUseCashDrawer.AutoSize = True
        Me.chkUseCashDrawer.Location = New System.Drawing.Point(21, 14)
        Me.chkUseCashDrawer.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkUseCashDrawer.Name = "chkUseCashDrawer"
        Me.chkUseCashDrawer.Size = New System.Drawing.Size(126, 20)
        Me.chkUseCashDrawer.TabIndex = 0
        Me.chkUseCashDrawer.Text = "Use Cash Drawer"
        Me.chkUseCashDrawer.UseVisualStyleBackColor = True
        '
        'fraCashDrawer
        '
        Me.fraCashDrawer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraCashDrawer.Controls.Add(Me.cmdTestDrawer)
        Me.fraCashDrawer.Controls.Add(Me.updPulse)
        Me.fraCashDrawer.Controls.Add(Me.lblPulse)
        Me.fraCashDrawer.Controls.Add(Me.cmbPrinter)
        Me.fraCashDrawer.Controls.Add(Me.lblPrinter)
        Me.fraCashDrawer.Location = New System.Drawing.Point(11, 17)
        Me.fraCashDrawer.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.fraCashDrawer.Name = "fraCashDrawer"
        Me.fraCashDrawer.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.fraCashDrawer.Size = New System.Drawing.Size(567, 136)
        Me.fraCashDrawer.TabIndex = 1
        Me.fraCashDrawer.TabStop = False
        '
        'cmdTestDrawer
        '
        Me.cmdTestDrawer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdTestDrawer.Location = New System.Drawing.Point(287, 79)
        Me.cmdTestDrawer.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdTestDrawer.Name = "cmdTestDrawer"
        Me.cmdTestDrawer.Size = New System.Drawing.Size(272, 27)
        Me.cmdTestDrawer.TabIndex = 5
        Me.cmdTestDrawer.Text = "Test: Open the drawer"
        Me.cmdTestDrawer.UseVisualStyleBackColor = True
        '
        'updPulse
        '
        Me.updPulse.Location = New System.Drawing.Point(215, 82)
        Me.updPulse.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.updPulse.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.updPulse.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.updPulse.Name = "updPulse"
        Me.updPulse.Size = New System.Drawing.Size(66, 23)
        Me.updPulse.TabIndex = 4
        Me.updPulse.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'lblPulse
        '
        Me.lblPulse.AutoSize = True
        Me.lblPulse.Location = New System.Drawing.Point(7, 84)
        Me.lblPulse.Name = "lblPulse"
        Me.lblPulse.Size = New System.Drawing.Size(113, 16)
        Me.lblPulse.TabIndex = 3
        Me.lblPulse.Text = "Pulse length (ms):"
        '
        'cmbPrinter
        '
        Me.cmbPrinter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPrinter.FormattingEnabled = True
        Me.cmbPrinter.Location = New System.Drawing.Point(215, 39)
        Me.cmbPrinter.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmbPrinter.Name = "cmbPrinter"
        Me.cmbPrinter.Size = New System.Drawing.Size(344, 24)
        Me.cmbPrinter.TabIndex = 2
        '
        'lblPrinter
        '
        Me.lblPrinter.AutoSize = True
        Me.lblPrinter.Location = New System.Drawing.Point(7, 43)
        Me.lblPrinter.Name = "lblPrinter"
        Me.lblPrinter.Size = New System.Drawing.Size(171, 16)
        Me.lblPrinter.TabIndex = 1
        Me.lblPrinter.Text = "Printer (must be Epson TM):"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(410, 165)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(496, 165)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmCashDrawer
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(588, 204)
        Me.Controls.Add(Me.chkUseCashDrawer)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.fraCashDrawer)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(550, 231)
        Me.Name = "frmCashDrawer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cash Drawer"
        Me.fraCashDrawer.ResumeLayout(False)
        Me.fraCashDrawer.PerformLayout()
        CType(Me.updPulse, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkUseCashDrawer As System.Windows.Forms.CheckBox
    Friend WithEvents fraCashDrawer As System.Windows.Forms.GroupBox
    Friend WithEvents cmbPrinter As System.Windows.Forms.ComboBox
    Friend WithEvents lblPrinter As System.Windows.Forms.Label
    Friend WithEvents cmdTestDrawer As System.Windows.Forms.Button
    Friend WithEvents updPulse As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblPulse As System.Windows.Forms.Label
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
End Class

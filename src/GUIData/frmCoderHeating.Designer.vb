<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCoderHeating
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
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.chkMetamorphosis = New System.Windows.Forms.CheckBox()
        Me.lblPrintStrobe = New System.Windows.Forms.Label()
        Me.lblEraseStrobe = New System.Windows.Forms.Label()
        Me.lblFastEraseStrobe = New System.Windows.Forms.Label()
        Me.lblPressure = New System.Windows.Forms.Label()
        Me.updPrintStrobe = New System.Windows.Forms.NumericUpDown()
        Me.updEraseStrobe = New System.Windows.Forms.NumericUpDown()
        Me.updFastEraseStrobe = New System.Windows.Forms.NumericUpDown()
        Me.updPressure = New System.Windows.Forms.NumericUpDown()
        CType(Me.updPrintStrobe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.updEraseStrobe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.updFastEraseStrobe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.updPressure, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(382, 187)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(295, 187)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 10
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'chkMetamorphosis
        '
        Me.chkMetamorphosis.AutoSize = True
        Me.chkMetamorphosis.Location = New System.Drawing.Point(12, 12)
        Me.chkMetamorphosis.Name = "chkMetamorphosis"
        Me.chkMetamorphosis.Size = New System.Drawing.Size(209, 20)
        Me.chkMetamorphosis.TabIndex = 1
        Me.chkMetamorphosis.Text = "Simultaneous Printing + Erasing"
        Me.chkMetamorphosis.UseVisualStyleBackColor = True
        '
        'lblPrintStrobe
        '
        Me.lblPrintStrobe.AutoSize = True
        Me.lblPrintStrobe.Location = New System.Drawing.Point(12, 40)
        Me.lblPrintStrobe.Name = "lblPrintStrobe"
        Me.lblPrintStrobe.Size = New System.Drawing.Size(81, 16)
        Me.lblPrintStrobe.TabIndex = 2
        Me.lblPrintStrobe.Text = "Print Strobe:"
        '
        'lblEraseStrobe
        '
        Me.lblEraseStrobe.AutoSize = True
        Me.lblEraseStrobe.Location = New System.Drawing.Point(12, 69)
        Me.lblEraseStrobe.Name = "lblEraseStrobe"
        Me.lblEraseStrobe.Size = New System.Drawing.Size(87, 16)
        Me.lblEraseStrobe.TabIndex = 4
        Me.lblEraseStrobe.Text = "Erase Strobe:"
        '
        'lblFastEraseStrobe
        '
        Me.lblFastEraseStrobe.AutoSize = True
        Me.lblFastEraseStrobe.Location = New System.Drawing.Point(12, 98)
        Me.lblFastEraseStrobe.Name = "lblFastEraseStrobe"
        Me.lblFastEraseStrobe.Size = New System.Drawing.Size(115, 16)
        Me.lblFastEraseStrobe.TabIndex = 6
        Me.lblFastEraseStrobe.Text = "Fast Erase Strobe:"
        '
        'lblPressure
        '
        Me.lblPressure.AutoSize = True
        Me.lblPressure.Location = New System.Drawing.Point(12, 127)
        Me.lblPressure.Name = "lblPressure"
        Me.lblPressure.Size = New System.Drawing.Size(63, 16)
        Me.lblPressure.TabIndex = 8
        Me.lblPressure.Text = "Pressure:"
        '
        'updPrintStrobe
        '
        Me.updPrintStrobe.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.updPrintStrobe.Location = New System.Drawing.Point(176, 38)
        Me.updPrintStrobe.Name = "updPrintStrobe"
        Me.updPrintStrobe.Size = New System.Drawing.Size(58, 23)
        Me.updPrintStrobe.TabIndex = 3
        '
        'updEraseStrobe
        '
        Me.updEraseStrobe.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.updEraseStrobe.Location = New System.Drawing.Point(176, 67)
        Me.updEraseStrobe.Name = "updEraseStrobe"
        Me.updEraseStrobe.Size = New System.Drawing.Size(58, 23)
        Me.updEraseStrobe.TabIndex = 5
        '
        'updFastEraseStrobe
        '
        Me.updFastEraseStrobe.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.updFastEraseStrobe.Location = New System.Drawing.Point(176, 96)
        Me.updFastEraseStrobe.Name = "updFastEraseStrobe"
        Me.updFastEraseStrobe.Size = New System.Drawing.Size(58, 23)
        Me.updFastEraseStrobe.TabIndex = 7
        '
        'updPressure
        '
        Me.updPressure.Location = New System.Drawing.Point(176, 125)
        Me.updPressure.Name = "updPressure"
        Me.updPressure.Size = New System.Drawing.Size(58, 23)
        Me.updPressure.TabIndex = 9
        '
        'frmCoderHeating
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(474, 226)
        Me.Controls.Add(Me.updPressure)
        Me.Controls.Add(Me.updFastEraseStrobe)
        Me.Controls.Add(Me.updEraseStrobe)
        Me.Controls.Add(Me.updPrintStrobe)
        Me.Controls.Add(Me.lblPressure)
        Me.Controls.Add(Me.lblFastEraseStrobe)
        Me.Controls.Add(Me.lblEraseStrobe)
        Me.Controls.Add(Me.lblPrintStrobe)
        Me.Controls.Add(Me.chkMetamorphosis)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCoderHeating"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmCoderHeating"
        CType(Me.updPrintStrobe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.updEraseStrobe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.updFastEraseStrobe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.updPressure, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkMetamorphosis As System.Windows.Forms.CheckBox
    Friend WithEvents lblPrintStrobe As System.Windows.Forms.Label
    Friend WithEvents lblEraseStrobe As System.Windows.Forms.Label
    Friend WithEvents lblFastEraseStrobe As System.Windows.Forms.Label
    Friend WithEvents lblPressure As System.Windows.Forms.Label
    Friend WithEvents updPrintStrobe As System.Windows.Forms.NumericUpDown
    Friend WithEvents updEraseStrobe As System.Windows.Forms.NumericUpDown
    Friend WithEvents updFastEraseStrobe As System.Windows.Forms.NumericUpDown
    Friend WithEvents updPressure As System.Windows.Forms.NumericUpDown
End Class

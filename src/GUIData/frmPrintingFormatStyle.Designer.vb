Partial Class frmPrintingFormatStyle
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintingFormatStyle))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkSideBar = New System.Windows.Forms.CheckBox()
        Me.chkSmallFont = New System.Windows.Forms.CheckBox()
        Me.chkItalic = New System.Windows.Forms.CheckBox()
        Me.chkUnderline = New System.Windows.Forms.CheckBox()
        Me.chkBold = New System.Windows.Forms.CheckBox()
        Me.chkReverse = New System.Windows.Forms.CheckBox()
        Me.cmdcancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'chkSideBar
        '
        Me.chkSideBar.AutoSize = True
        Me.chkSideBar.BackColor = System.Drawing.SystemColors.Control
        Me.chkSideBar.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSideBar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSideBar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSideBar.Location = New System.Drawing.Point(191, 92)
        Me.chkSideBar.Name = "chkSideBar"
        Me.chkSideBar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSideBar.Size = New System.Drawing.Size(73, 20)
        Me.chkSideBar.TabIndex = 5
        Me.chkSideBar.Text = "&Encadré"
        Me.chkSideBar.UseVisualStyleBackColor = False
        '
        'chkSmallFont
        '
        Me.chkSmallFont.AutoSize = True
        Me.chkSmallFont.BackColor = System.Drawing.SystemColors.Control
        Me.chkSmallFont.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSmallFont.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSmallFont.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSmallFont.Location = New System.Drawing.Point(191, 48)
        Me.chkSmallFont.Name = "chkSmallFont"
        Me.chkSmallFont.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSmallFont.Size = New System.Drawing.Size(96, 20)
        Me.chkSmallFont.TabIndex = 3
        Me.chkSmallFont.Text = "&Petite police"
        Me.chkSmallFont.UseVisualStyleBackColor = False
        '
        'chkItalic
        '
        Me.chkItalic.AutoSize = True
        Me.chkItalic.BackColor = System.Drawing.SystemColors.Control
        Me.chkItalic.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkItalic.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkItalic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkItalic.Location = New System.Drawing.Point(24, 92)
        Me.chkItalic.Name = "chkItalic"
        Me.chkItalic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkItalic.Size = New System.Drawing.Size(69, 20)
        Me.chkItalic.TabIndex = 4
        Me.chkItalic.Text = "&Italique"
        Me.chkItalic.UseVisualStyleBackColor = False
        '
        'chkUnderline
        '
        Me.chkUnderline.AutoSize = True
        Me.chkUnderline.BackColor = System.Drawing.SystemColors.Control
        Me.chkUnderline.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUnderline.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUnderline.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUnderline.Location = New System.Drawing.Point(24, 48)
        Me.chkUnderline.Name = "chkUnderline"
        Me.chkUnderline.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUnderline.Size = New System.Drawing.Size(76, 20)
        Me.chkUnderline.TabIndex = 2
        Me.chkUnderline.Text = "&Souligné"
        Me.chkUnderline.UseVisualStyleBackColor = False
        '
        'chkBold
        '
        Me.chkBold.AutoSize = True
        Me.chkBold.BackColor = System.Drawing.SystemColors.Control
        Me.chkBold.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkBold.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBold.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkBold.Location = New System.Drawing.Point(24, 8)
        Me.chkBold.Name = "chkBold"
        Me.chkBold.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkBold.Size = New System.Drawing.Size(53, 20)
        Me.chkBold.TabIndex = 0
        Me.chkBold.Text = "&Gras"
        Me.chkBold.UseVisualStyleBackColor = False
        '
        'chkReverse
        '
        Me.chkReverse.AutoSize = True
        Me.chkReverse.BackColor = System.Drawing.SystemColors.Control
        Me.chkReverse.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkReverse.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkReverse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkReverse.Location = New System.Drawing.Point(191, 8)
        Me.chkReverse.Name = "chkReverse"
        Me.chkReverse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkReverse.Size = New System.Drawing.Size(69, 20)
        Me.chkReverse.TabIndex = 1
        Me.chkReverse.Text = "In&versé"
        Me.chkReverse.UseVisualStyleBackColor = False
        '
        'cmdcancel
        '
        Me.cmdcancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdcancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdcancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdcancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdcancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdcancel.Location = New System.Drawing.Point(267, 142)
        Me.cmdcancel.Name = "cmdcancel"
        Me.cmdcancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdcancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdcancel.TabIndex = 7
        Me.cmdcancel.Text = "&Annuler"
        Me.cmdcancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(180, 142)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frmPrintingFormatStyle
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdcancel
        Me.ClientSize = New System.Drawing.Size(360, 181)
        Me.Controls.Add(Me.chkSideBar)
        Me.Controls.Add(Me.chkSmallFont)
        Me.Controls.Add(Me.chkItalic)
        Me.Controls.Add(Me.chkUnderline)
        Me.Controls.Add(Me.chkBold)
        Me.Controls.Add(Me.chkReverse)
        Me.Controls.Add(Me.cmdcancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 27)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrintingFormatStyle"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents chkSideBar As System.Windows.Forms.CheckBox
    Public WithEvents chkSmallFont As System.Windows.Forms.CheckBox
    Public WithEvents chkItalic As System.Windows.Forms.CheckBox
    Public WithEvents chkUnderline As System.Windows.Forms.CheckBox
    Public WithEvents chkBold As System.Windows.Forms.CheckBox
    Public WithEvents chkReverse As System.Windows.Forms.CheckBox
    Public WithEvents cmdcancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
#End Region 
End Class

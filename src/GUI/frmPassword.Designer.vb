<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPassword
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

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPassword))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.picPassword = New System.Windows.Forms.PictureBox()
        Me.fraLogin = New System.Windows.Forms.Panel()
        Me.txtLogin = New System.Windows.Forms.TextBox()
        Me.lblLogin = New System.Windows.Forms.Label()
        Me.fraPassword = New System.Windows.Forms.Panel()
        Me.fraChangePassword = New System.Windows.Forms.Panel()
        Me.mskNew2 = New GXMask.GMask()
        Me.mskNew1 = New GXMask.GMask()
        Me.lblNew1 = New System.Windows.Forms.Label()
        Me.lblNew2 = New System.Windows.Forms.Label()
        Me.cmdChange = New System.Windows.Forms.Button()
        Me.mskPassword = New GXMask.GMask()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        CType(Me.picPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraLogin.SuspendLayout()
        Me.fraPassword.SuspendLayout()
        Me.fraChangePassword.SuspendLayout()
        CType(Me.mskNew2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskNew1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picPassword
        '
        Me.picPassword.BackColor = System.Drawing.SystemColors.Control
        Me.picPassword.Cursor = System.Windows.Forms.Cursors.Default
        Me.picPassword.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picPassword.Image = CType(resources.GetObject("picPassword.Image"), System.Drawing.Image)
        Me.picPassword.Location = New System.Drawing.Point(378, 12)
        Me.picPassword.Name = "picPassword"
        Me.picPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picPassword.Size = New System.Drawing.Size(40, 38)
        Me.picPassword.TabIndex = 3
        Me.picPassword.TabStop = False
        '
        'fraLogin
        '
        Me.fraLogin.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.fraLogin.Controls.Add(Me.txtLogin)
        Me.fraLogin.Controls.Add(Me.lblLogin)
        Me.fraLogin.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraLogin.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraLogin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLogin.Location = New System.Drawing.Point(10, 14)
        Me.fraLogin.Name = "fraLogin"
        Me.fraLogin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraLogin.Size = New System.Drawing.Size(357, 27)
        Me.fraLogin.TabIndex = 0
        Me.fraLogin.Text = "Frame1"
        '
        'txtLogin
        '
        Me.txtLogin.AcceptsReturn = True
        Me.txtLogin.BackColor = System.Drawing.SystemColors.Window
        Me.txtLogin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLogin.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLogin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLogin.Location = New System.Drawing.Point(112, 0)
        Me.txtLogin.MaxLength = 0
        Me.txtLogin.Name = "txtLogin"
        Me.txtLogin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLogin.Size = New System.Drawing.Size(231, 23)
        Me.txtLogin.TabIndex = 2
        '
        'lblLogin
        '
        Me.lblLogin.AutoSize = True
        Me.lblLogin.BackColor = System.Drawing.SystemColors.Control
        Me.lblLogin.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLogin.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLogin.Location = New System.Drawing.Point(0, 2)
        Me.lblLogin.Name = "lblLogin"
        Me.lblLogin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLogin.Size = New System.Drawing.Size(60, 16)
        Me.lblLogin.TabIndex = 1
        Me.lblLogin.Text = "lblLogin :"
        '
        'fraPassword
        '
        Me.fraPassword.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.fraPassword.Controls.Add(Me.fraChangePassword)
        Me.fraPassword.Controls.Add(Me.cmdChange)
        Me.fraPassword.Controls.Add(Me.mskPassword)
        Me.fraPassword.Controls.Add(Me.lblPassword)
        Me.fraPassword.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraPassword.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraPassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraPassword.Location = New System.Drawing.Point(10, 51)
        Me.fraPassword.Name = "fraPassword"
        Me.fraPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraPassword.Size = New System.Drawing.Size(418, 86)
        Me.fraPassword.TabIndex = 4
        Me.fraPassword.Text = "Frame1"
        '
        'fraChangePassword
        '
        Me.fraChangePassword.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.fraChangePassword.Controls.Add(Me.mskNew2)
        Me.fraChangePassword.Controls.Add(Me.mskNew1)
        Me.fraChangePassword.Controls.Add(Me.lblNew1)
        Me.fraChangePassword.Controls.Add(Me.lblNew2)
        Me.fraChangePassword.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraChangePassword.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraChangePassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraChangePassword.Location = New System.Drawing.Point(0, 29)
        Me.fraChangePassword.Name = "fraChangePassword"
        Me.fraChangePassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraChangePassword.Size = New System.Drawing.Size(344, 56)
        Me.fraChangePassword.TabIndex = 8
        Me.fraChangePassword.Text = "Frame1"
        '
        'mskNew2
        '
        Me.mskNew2.BackColor = System.Drawing.SystemColors.Window
        Me.mskNew2.BorderStyle = CType(1, Short)
        Me.mskNew2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskNew2.FontBold = False
        Me.mskNew2.FontSize = CType(10, Short)
        Me.mskNew2.GEnabled = True
        Me.mskNew2.Location = New System.Drawing.Point(112, 30)
        Me.mskNew2.Mask = Nothing
        Me.mskNew2.MaxLength = CType(20, Short)
        Me.mskNew2.Name = "mskNew2"
        Me.mskNew2.PasswordChar = "*"
        Me.mskNew2.PromptInclude = False
        Me.mskNew2.Size = New System.Drawing.Size(231, 23)
        Me.mskNew2.TabIndex = 12
        Me.mskNew2.UpperLower = True
        '
        'mskNew1
        '
        Me.mskNew1.BackColor = System.Drawing.SystemColors.Window
        Me.mskNew1.BorderStyle = CType(1, Short)
        Me.mskNew1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskNew1.FontBold = False
        Me.mskNew1.FontSize = CType(10, Short)
        Me.mskNew1.GEnabled = True
        Me.mskNew1.Location = New System.Drawing.Point(112, 0)
        Me.mskNew1.Mask = Nothing
        Me.mskNew1.MaxLength = CType(20, Short)
        Me.mskNew1.Name = "mskNew1"
        Me.mskNew1.PasswordChar = "*"
        Me.mskNew1.PromptInclude = False
        Me.mskNew1.Size = New System.Drawing.Size(231, 23)
        Me.mskNew1.TabIndex = 10
        Me.mskNew1.UpperLower = True
        '
        'lblNew1
        '
        Me.lblNew1.AutoSize = True
        Me.lblNew1.BackColor = System.Drawing.SystemColors.Control
        Me.lblNew1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNew1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNew1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNew1.Location = New System.Drawing.Point(0, 4)
        Me.lblNew1.Name = "lblNew1"
        Me.lblNew1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNew1.Size = New System.Drawing.Size(62, 16)
        Me.lblNew1.TabIndex = 9
        Me.lblNew1.Text = "lblNew1 :"
        '
        'lblNew2
        '
        Me.lblNew2.AutoSize = True
        Me.lblNew2.BackColor = System.Drawing.SystemColors.Control
        Me.lblNew2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNew2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNew2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNew2.Location = New System.Drawing.Point(0, 35)
        Me.lblNew2.Name = "lblNew2"
        Me.lblNew2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNew2.Size = New System.Drawing.Size(62, 16)
        Me.lblNew2.TabIndex = 11
        Me.lblNew2.Text = "lblNew2 :"
        '
        'cmdChange
        '
        Me.cmdChange.BackColor = System.Drawing.SystemColors.Control
        Me.cmdChange.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdChange.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdChange.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdChange.Location = New System.Drawing.Point(349, 0)
        Me.cmdChange.Name = "cmdChange"
        Me.cmdChange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdChange.Size = New System.Drawing.Size(66, 25)
        Me.cmdChange.TabIndex = 7
        Me.cmdChange.Text = "cmdChange"
        Me.cmdChange.UseVisualStyleBackColor = True
        '
        'mskPassword
        '
        Me.mskPassword.BackColor = System.Drawing.SystemColors.Window
        Me.mskPassword.BorderStyle = CType(1, Short)
        Me.mskPassword.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskPassword.FontBold = False
        Me.mskPassword.FontSize = CType(10, Short)
        Me.mskPassword.GEnabled = True
        Me.mskPassword.Location = New System.Drawing.Point(112, 0)
        Me.mskPassword.Mask = Nothing
        Me.mskPassword.MaxLength = CType(20, Short)
        Me.mskPassword.Name = "mskPassword"
        Me.mskPassword.PasswordChar = "*"
        Me.mskPassword.PromptInclude = False
        Me.mskPassword.Size = New System.Drawing.Size(231, 23)
        Me.mskPassword.TabIndex = 6
        Me.mskPassword.UpperLower = True
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.BackColor = System.Drawing.SystemColors.Control
        Me.lblPassword.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPassword.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPassword.Location = New System.Drawing.Point(0, 3)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPassword.Size = New System.Drawing.Size(76, 16)
        Me.lblPassword.TabIndex = 5
        Me.lblPassword.Text = "lblPassword"
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(348, 159)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 14
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(262, 159)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 13
        Me.cmdOK.Text = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'frmPassword
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(436, 194)
        Me.Controls.Add(Me.picPassword)
        Me.Controls.Add(Me.fraLogin)
        Me.Controls.Add(Me.fraPassword)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPassword"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmPassword"
        CType(Me.picPassword, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraLogin.ResumeLayout(False)
        Me.fraLogin.PerformLayout()
        Me.fraPassword.ResumeLayout(False)
        Me.fraPassword.PerformLayout()
        Me.fraChangePassword.ResumeLayout(False)
        Me.fraChangePassword.PerformLayout()
        CType(Me.mskNew2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskNew1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskPassword, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents picPassword As System.Windows.Forms.PictureBox
    Public WithEvents txtLogin As System.Windows.Forms.TextBox
    Public WithEvents lblLogin As System.Windows.Forms.Label
    Public WithEvents fraLogin As System.Windows.Forms.Panel
    Public WithEvents mskNew2 As GXMask.GMask
    Public WithEvents mskNew1 As GXMask.GMask
    Public WithEvents lblNew1 As System.Windows.Forms.Label
    Public WithEvents lblNew2 As System.Windows.Forms.Label
    Public WithEvents fraChangePassword As System.Windows.Forms.Panel
    Public WithEvents cmdChange As System.Windows.Forms.Button
    Public WithEvents mskPassword As GXMask.GMask
    Public WithEvents lblPassword As System.Windows.Forms.Label
    Public WithEvents fraPassword As System.Windows.Forms.Panel
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
#End Region
End Class

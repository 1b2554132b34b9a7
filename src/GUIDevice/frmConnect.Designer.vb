Partial Class frmConnect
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

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As New System.ComponentModel.ComponentResourceManager(GetType(frmConnect))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.fraUser = New System.Windows.Forms.GroupBox
		Me.mskUserCode = New GXMask.GMask
		Me.mskPassword = New GXMask.GMask
		Me.lblPassword = New System.Windows.Forms.Label
		Me.lblUserCode = New System.Windows.Forms.Label
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.lblCompany = New System.Windows.Forms.Label
		Me.GComboExp = New GXCombo.GCombo
		Me.fraUser.SuspendLayout()
		CType(Me.mskUserCode, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mskPassword, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GComboExp, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'fraUser
		'
		Me.fraUser.Anchor = ((System.Windows.Forms.AnchorStyles.Top _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
		Me.fraUser.BackColor = System.Drawing.SystemColors.Control
		Me.fraUser.Controls.Add(Me.mskUserCode)
		Me.fraUser.Controls.Add(Me.mskPassword)
		Me.fraUser.Controls.Add(Me.lblPassword)
		Me.fraUser.Controls.Add(Me.lblUserCode)
		Me.fraUser.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraUser.Location = New System.Drawing.Point(9, 54)
		Me.fraUser.Name = "fraUser"
		Me.fraUser.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraUser.Size = New System.Drawing.Size(350, 106)
		Me.fraUser.TabIndex = 8
		Me.fraUser.TabStop = False
		Me.fraUser.Text = "Utilisateur"
		Me.fraUser.UseCompatibleTextRendering = True
		'
		'mskUserCode
		'
		Me.mskUserCode.BackColor = System.Drawing.SystemColors.Window
		Me.mskUserCode.BorderStyle = 1
		Me.mskUserCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskUserCode.FontBold = False
		Me.mskUserCode.FontSize = 10
		Me.mskUserCode.GEnabled = True
        Me.mskUserCode.Location = New System.Drawing.Point(115, 25)
        Me.mskUserCode.Mask = Nothing
        Me.mskUserCode.MaxLength = 5
		Me.mskUserCode.Name = "mskUserCode"
		Me.mskUserCode.PasswordChar = ""
		Me.mskUserCode.PromptInclude = False
		Me.mskUserCode.Size = New System.Drawing.Size(64, 23)
		Me.mskUserCode.TabIndex = 3
		Me.mskUserCode.UpperLower = False
		'
		'mskPassword
		'
		Me.mskPassword.Anchor = ((System.Windows.Forms.AnchorStyles.Top _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
		Me.mskPassword.BackColor = System.Drawing.SystemColors.Window
		Me.mskPassword.BorderStyle = 1
		Me.mskPassword.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.mskPassword.FontBold = False
		Me.mskPassword.FontSize = 10
		Me.mskPassword.GEnabled = True
        Me.mskPassword.Location = New System.Drawing.Point(115, 69)
        Me.mskPassword.Mask = Nothing
        Me.mskPassword.MaxLength = 21
		Me.mskPassword.Name = "mskPassword"
		Me.mskPassword.PasswordChar = "*"
		Me.mskPassword.PromptInclude = False
		Me.mskPassword.Size = New System.Drawing.Size(179, 23)
		Me.mskPassword.TabIndex = 5
		Me.mskPassword.UpperLower = True
		'
		'lblPassword
		'
		Me.lblPassword.AutoSize = True
		Me.lblPassword.BackColor = System.Drawing.SystemColors.Control
		Me.lblPassword.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPassword.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPassword.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPassword.Location = New System.Drawing.Point(12, 72)
		Me.lblPassword.Name = "lblPassword"
		Me.lblPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPassword.Size = New System.Drawing.Size(93, 16)
		Me.lblPassword.TabIndex = 4
		Me.lblPassword.Text = "&Mot de passe :"
		'
		'lblUserCode
		'
		Me.lblUserCode.AutoSize = True
		Me.lblUserCode.BackColor = System.Drawing.SystemColors.Control
		Me.lblUserCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblUserCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUserCode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblUserCode.Location = New System.Drawing.Point(12, 28)
		Me.lblUserCode.Name = "lblUserCode"
		Me.lblUserCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblUserCode.Size = New System.Drawing.Size(46, 16)
		Me.lblUserCode.TabIndex = 2
		Me.lblUserCode.Text = "&Code :"
		'
		'cmdOK
		'
		Me.cmdOK.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(193, 176)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(80, 27)
		Me.cmdOK.TabIndex = 6
		Me.cmdOK.Text = "&OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(279, 176)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
		Me.cmdCancel.TabIndex = 7
		Me.cmdCancel.Text = "&Annuler"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'lblCompany
		'
		Me.lblCompany.AutoSize = True
		Me.lblCompany.BackColor = System.Drawing.SystemColors.Control
		Me.lblCompany.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCompany.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCompany.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCompany.Location = New System.Drawing.Point(16, 15)
		Me.lblCompany.Name = "lblCompany"
		Me.lblCompany.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCompany.Size = New System.Drawing.Size(105, 16)
		Me.lblCompany.TabIndex = 0
		Me.lblCompany.Text = "Code &exploitant :"
		'
		'GComboExp
		'
		Me.GComboExp.Anchor = ((System.Windows.Forms.AnchorStyles.Top _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
		Me.GComboExp.BackColor = System.Drawing.SystemColors.Window
		Me.GComboExp.BoundColumn = Nothing
		Me.GComboExp.BoundText = ""
		Me.GComboExp.DSN = Nothing
        Me.GComboExp.FontSize = 10
		Me.GComboExp.GEnabled = True
        Me.GComboExp.ListField = Nothing
        Me.GComboExp.Location = New System.Drawing.Point(124, 12)
        Me.GComboExp.Mask = Nothing
		Me.GComboExp.MaxLength = 0
		Me.GComboExp.Name = "GComboExp"
		Me.GComboExp.SelectedIndex = -1
        Me.GComboExp.Size = New System.Drawing.Size(235, 24)
        Me.GComboExp.SQL = Nothing
		Me.GComboExp.TabIndex = 1
		Me.GComboExp.Tabul = False
		Me.GComboExp.TextProportion = 0.25R
		Me.GComboExp.UpperLower = True
		Me.GComboExp.VisibleText = True
		'
		'frmConnect
		'
		Me.AcceptButton = Me.cmdOK
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(367, 213)
		Me.Controls.Add(Me.fraUser)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.GComboExp)
		Me.Controls.Add(Me.lblCompany)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(2, 27)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(375, 247)
		Me.Name = "frmConnect"
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Connexion"
		Me.fraUser.ResumeLayout(False)
		Me.fraUser.PerformLayout()
		CType(Me.mskUserCode, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mskPassword, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GComboExp, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip

#End Region 
	Public WithEvents mskUserCode As GXMask.GMask
    Public WithEvents mskPassword As GXMask.GMask
    Public WithEvents lblPassword As System.Windows.Forms.Label
    Public WithEvents lblUserCode As System.Windows.Forms.Label
    Public WithEvents fraUser As System.Windows.Forms.GroupBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents lblCompany As System.Windows.Forms.Label
    Public WithEvents GComboExp As GXCombo.GCombo
End Class

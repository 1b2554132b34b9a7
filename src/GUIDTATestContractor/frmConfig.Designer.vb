<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.TabControl_options = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.ComboBox_wsUrl = New System.Windows.Forms.ComboBox
        Me.GroupBox_catalog = New System.Windows.Forms.GroupBox
        Me.TextBox_pass = New System.Windows.Forms.TextBox
        Me.TextBox_contractorId = New System.Windows.Forms.TextBox
        Me.TextBox_login = New System.Windows.Forms.TextBox
        Me.ComboBox_clientID = New System.Windows.Forms.ComboBox
        Me.Label_contractorID = New System.Windows.Forms.Label
        Me.Label_password = New System.Windows.Forms.Label
        Me.Label_login = New System.Windows.Forms.Label
        Me.Label_clientID = New System.Windows.Forms.Label
        Me.Label_urlws = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.CheckBox_proxy = New System.Windows.Forms.CheckBox
        Me.GroupBox_proxy = New System.Windows.Forms.GroupBox
        Me.Label_proxyPass = New System.Windows.Forms.Label
        Me.Label_proxyUser = New System.Windows.Forms.Label
        Me.Label_proxyUrl = New System.Windows.Forms.Label
        Me.TextBox_proxyPass = New System.Windows.Forms.TextBox
        Me.TextBox_proxyUser = New System.Windows.Forms.TextBox
        Me.TextBox_proxyUrl = New System.Windows.Forms.TextBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.CheckBox_log = New System.Windows.Forms.CheckBox
        Me.Button_test = New System.Windows.Forms.Button
        Me.TabControl_options.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox_catalog.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox_proxy.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.Location = New System.Drawing.Point(407, 273)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 27)
        Me.OK_Button.TabIndex = 3
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseCompatibleTextRendering = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(480, 273)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 27)
        Me.Cancel_Button.TabIndex = 4
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseCompatibleTextRendering = True
        '
        'TabControl_options
        '
        Me.TabControl_options.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl_options.Controls.Add(Me.TabPage1)
        Me.TabControl_options.Controls.Add(Me.TabPage2)
        Me.TabControl_options.Controls.Add(Me.TabPage3)
        Me.TabControl_options.Location = New System.Drawing.Point(12, 5)
        Me.TabControl_options.Name = "TabControl_options"
        Me.TabControl_options.SelectedIndex = 0
        Me.TabControl_options.Size = New System.Drawing.Size(535, 260)
        Me.TabControl_options.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.ComboBox_wsUrl)
        Me.TabPage1.Controls.Add(Me.GroupBox_catalog)
        Me.TabPage1.Controls.Add(Me.Label_urlws)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(527, 234)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Connection"
        '
        'ComboBox_wsUrl
        '
        Me.ComboBox_wsUrl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_wsUrl.FormattingEnabled = True
        Me.ComboBox_wsUrl.Location = New System.Drawing.Point(137, 19)
        Me.ComboBox_wsUrl.Name = "ComboBox_wsUrl"
        Me.ComboBox_wsUrl.Size = New System.Drawing.Size(345, 21)
        Me.ComboBox_wsUrl.TabIndex = 1
        '
        'GroupBox_catalog
        '
        Me.GroupBox_catalog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox_catalog.Controls.Add(Me.TextBox_pass)
        Me.GroupBox_catalog.Controls.Add(Me.TextBox_contractorId)
        Me.GroupBox_catalog.Controls.Add(Me.TextBox_login)
        Me.GroupBox_catalog.Controls.Add(Me.ComboBox_clientID)
        Me.GroupBox_catalog.Controls.Add(Me.Label_contractorID)
        Me.GroupBox_catalog.Controls.Add(Me.Label_password)
        Me.GroupBox_catalog.Controls.Add(Me.Label_login)
        Me.GroupBox_catalog.Controls.Add(Me.Label_clientID)
        Me.GroupBox_catalog.Location = New System.Drawing.Point(24, 54)
        Me.GroupBox_catalog.Name = "GroupBox_catalog"
        Me.GroupBox_catalog.Size = New System.Drawing.Size(480, 159)
        Me.GroupBox_catalog.TabIndex = 2
        Me.GroupBox_catalog.TabStop = False
        Me.GroupBox_catalog.Text = "Authentication"
        '
        'TextBox_pass
        '
        Me.TextBox_pass.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_pass.Location = New System.Drawing.Point(113, 125)
        Me.TextBox_pass.Name = "TextBox_pass"
        Me.TextBox_pass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox_pass.Size = New System.Drawing.Size(344, 20)
        Me.TextBox_pass.TabIndex = 7
        Me.TextBox_pass.UseSystemPasswordChar = True
        '
        'TextBox_contractorId
        '
        Me.TextBox_contractorId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_contractorId.Location = New System.Drawing.Point(114, 19)
        Me.TextBox_contractorId.Name = "TextBox_contractorId"
        Me.TextBox_contractorId.Size = New System.Drawing.Size(344, 20)
        Me.TextBox_contractorId.TabIndex = 1
        '
        'TextBox_login
        '
        Me.TextBox_login.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_login.Location = New System.Drawing.Point(113, 89)
        Me.TextBox_login.Name = "TextBox_login"
        Me.TextBox_login.Size = New System.Drawing.Size(344, 20)
        Me.TextBox_login.TabIndex = 5
        '
        'ComboBox_clientID
        '
        Me.ComboBox_clientID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBox_clientID.FormattingEnabled = True
        Me.ComboBox_clientID.Location = New System.Drawing.Point(113, 53)
        Me.ComboBox_clientID.Name = "ComboBox_clientID"
        Me.ComboBox_clientID.Size = New System.Drawing.Size(345, 21)
        Me.ComboBox_clientID.TabIndex = 3
        '
        'Label_contractorID
        '
        Me.Label_contractorID.Location = New System.Drawing.Point(27, 18)
        Me.Label_contractorID.Name = "Label_contractorID"
        Me.Label_contractorID.Size = New System.Drawing.Size(101, 21)
        Me.Label_contractorID.TabIndex = 0
        Me.Label_contractorID.Text = "Contractor Id:"
        Me.Label_contractorID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_password
        '
        Me.Label_password.Location = New System.Drawing.Point(26, 124)
        Me.Label_password.Name = "Label_password"
        Me.Label_password.Size = New System.Drawing.Size(101, 21)
        Me.Label_password.TabIndex = 6
        Me.Label_password.Text = "Password:"
        Me.Label_password.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_login
        '
        Me.Label_login.Location = New System.Drawing.Point(26, 88)
        Me.Label_login.Name = "Label_login"
        Me.Label_login.Size = New System.Drawing.Size(101, 21)
        Me.Label_login.TabIndex = 4
        Me.Label_login.Text = "Login:"
        Me.Label_login.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_clientID
        '
        Me.Label_clientID.Location = New System.Drawing.Point(26, 53)
        Me.Label_clientID.Name = "Label_clientID"
        Me.Label_clientID.Size = New System.Drawing.Size(101, 21)
        Me.Label_clientID.TabIndex = 2
        Me.Label_clientID.Text = "Client Id:"
        Me.Label_clientID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_urlws
        '
        Me.Label_urlws.AutoSize = True
        Me.Label_urlws.Location = New System.Drawing.Point(32, 21)
        Me.Label_urlws.Name = "Label_urlws"
        Me.Label_urlws.Size = New System.Drawing.Size(84, 13)
        Me.Label_urlws.TabIndex = 0
        Me.Label_urlws.Text = "Web service url:"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.CheckBox_proxy)
        Me.TabPage2.Controls.Add(Me.GroupBox_proxy)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(527, 234)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Proxy"
        '
        'CheckBox_proxy
        '
        Me.CheckBox_proxy.AutoSize = True
        Me.CheckBox_proxy.Location = New System.Drawing.Point(34, 17)
        Me.CheckBox_proxy.Name = "CheckBox_proxy"
        Me.CheckBox_proxy.Size = New System.Drawing.Size(82, 17)
        Me.CheckBox_proxy.TabIndex = 0
        Me.CheckBox_proxy.Text = "Use a proxy"
        Me.CheckBox_proxy.UseVisualStyleBackColor = True
        '
        'GroupBox_proxy
        '
        Me.GroupBox_proxy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox_proxy.Controls.Add(Me.Label_proxyPass)
        Me.GroupBox_proxy.Controls.Add(Me.Label_proxyUser)
        Me.GroupBox_proxy.Controls.Add(Me.Label_proxyUrl)
        Me.GroupBox_proxy.Controls.Add(Me.TextBox_proxyPass)
        Me.GroupBox_proxy.Controls.Add(Me.TextBox_proxyUser)
        Me.GroupBox_proxy.Controls.Add(Me.TextBox_proxyUrl)
        Me.GroupBox_proxy.Location = New System.Drawing.Point(24, 46)
        Me.GroupBox_proxy.Name = "GroupBox_proxy"
        Me.GroupBox_proxy.Size = New System.Drawing.Size(480, 133)
        Me.GroupBox_proxy.TabIndex = 1
        Me.GroupBox_proxy.TabStop = False
        Me.GroupBox_proxy.Text = "Proxy settings"
        '
        'Label_proxyPass
        '
        Me.Label_proxyPass.Location = New System.Drawing.Point(33, 95)
        Me.Label_proxyPass.Name = "Label_proxyPass"
        Me.Label_proxyPass.Size = New System.Drawing.Size(74, 21)
        Me.Label_proxyPass.TabIndex = 4
        Me.Label_proxyPass.Text = "Password:"
        Me.Label_proxyPass.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_proxyUser
        '
        Me.Label_proxyUser.Location = New System.Drawing.Point(33, 60)
        Me.Label_proxyUser.Name = "Label_proxyUser"
        Me.Label_proxyUser.Size = New System.Drawing.Size(74, 21)
        Me.Label_proxyUser.TabIndex = 2
        Me.Label_proxyUser.Text = "User:"
        Me.Label_proxyUser.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_proxyUrl
        '
        Me.Label_proxyUrl.Location = New System.Drawing.Point(33, 24)
        Me.Label_proxyUrl.Name = "Label_proxyUrl"
        Me.Label_proxyUrl.Size = New System.Drawing.Size(74, 21)
        Me.Label_proxyUrl.TabIndex = 0
        Me.Label_proxyUrl.Text = "Url :"
        Me.Label_proxyUrl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox_proxyPass
        '
        Me.TextBox_proxyPass.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_proxyPass.Location = New System.Drawing.Point(113, 96)
        Me.TextBox_proxyPass.Name = "TextBox_proxyPass"
        Me.TextBox_proxyPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox_proxyPass.Size = New System.Drawing.Size(344, 20)
        Me.TextBox_proxyPass.TabIndex = 5
        Me.TextBox_proxyPass.UseSystemPasswordChar = True
        '
        'TextBox_proxyUser
        '
        Me.TextBox_proxyUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_proxyUser.Location = New System.Drawing.Point(113, 61)
        Me.TextBox_proxyUser.Name = "TextBox_proxyUser"
        Me.TextBox_proxyUser.Size = New System.Drawing.Size(344, 20)
        Me.TextBox_proxyUser.TabIndex = 3
        '
        'TextBox_proxyUrl
        '
        Me.TextBox_proxyUrl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_proxyUrl.Location = New System.Drawing.Point(113, 25)
        Me.TextBox_proxyUrl.Name = "TextBox_proxyUrl"
        Me.TextBox_proxyUrl.Size = New System.Drawing.Size(344, 20)
        Me.TextBox_proxyUrl.TabIndex = 1
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.CheckBox_log)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(527, 234)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Misc"
        '
        'CheckBox_log
        '
        Me.CheckBox_log.AutoSize = True
        Me.CheckBox_log.Location = New System.Drawing.Point(23, 19)
        Me.CheckBox_log.Name = "CheckBox_log"
        Me.CheckBox_log.Size = New System.Drawing.Size(117, 17)
        Me.CheckBox_log.TabIndex = 0
        Me.CheckBox_log.Text = "Show log at startup"
        Me.CheckBox_log.UseVisualStyleBackColor = True
        '
        'Button_test
        '
        Me.Button_test.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_test.Location = New System.Drawing.Point(301, 273)
        Me.Button_test.Name = "Button_test"
        Me.Button_test.Size = New System.Drawing.Size(100, 27)
        Me.Button_test.TabIndex = 1
        Me.Button_test.Text = "Test connection"
        Me.Button_test.UseCompatibleTextRendering = True
        '
        'frmConfig
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(559, 307)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Button_test)
        Me.Controls.Add(Me.TabControl_options)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfig"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configuration"
        Me.TabControl_options.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox_catalog.ResumeLayout(False)
        Me.GroupBox_catalog.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox_proxy.ResumeLayout(False)
        Me.GroupBox_proxy.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents TabControl_options As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label_urlws As System.Windows.Forms.Label
    Friend WithEvents GroupBox_catalog As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox_contractorId As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_pass As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_login As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox_clientID As System.Windows.Forms.ComboBox
    Friend WithEvents Label_contractorID As System.Windows.Forms.Label
    Friend WithEvents Label_password As System.Windows.Forms.Label
    Friend WithEvents Label_login As System.Windows.Forms.Label
    Friend WithEvents Label_clientID As System.Windows.Forms.Label
    Friend WithEvents GroupBox_proxy As System.Windows.Forms.GroupBox
    Friend WithEvents Label_proxyPass As System.Windows.Forms.Label
    Friend WithEvents Label_proxyUser As System.Windows.Forms.Label
    Friend WithEvents Label_proxyUrl As System.Windows.Forms.Label
    Friend WithEvents TextBox_proxyPass As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_proxyUser As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_proxyUrl As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_proxy As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents CheckBox_log As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox_wsUrl As System.Windows.Forms.ComboBox
    Friend WithEvents Button_test As System.Windows.Forms.Button

End Class

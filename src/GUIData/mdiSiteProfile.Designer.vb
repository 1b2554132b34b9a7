<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mdiSiteProfile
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
    Me.cmdCancel = New System.Windows.Forms.Button
    Me.cmdOK = New System.Windows.Forms.Button
    Me.fraId = New System.Windows.Forms.GroupBox
    Me.mskCode = New GXMask.GMask
    Me.lblCodeValue = New System.Windows.Forms.Label
    Me.lblCode = New System.Windows.Forms.Label
    Me.lblLabel = New System.Windows.Forms.Label
    Me.mskLabel = New GXMask.GMask
    Me.fraCRM = New System.Windows.Forms.GroupBox
    Me.chkCRM = New System.Windows.Forms.CheckBox
    Me.cmbCRMServer = New System.Windows.Forms.ComboBox
    Me.cmdCRMPhotoBrowse = New System.Windows.Forms.Button
    Me.lblCRMPhoto = New System.Windows.Forms.Label
    Me.txtCRMPhoto = New System.Windows.Forms.TextBox
    Me.lblCRMServer = New System.Windows.Forms.Label
    Me.fraGSL = New System.Windows.Forms.GroupBox
    Me.chkGSL = New System.Windows.Forms.CheckBox
    Me.cmbGSLServer = New System.Windows.Forms.ComboBox
    Me.lblGSLServer = New System.Windows.Forms.Label
    Me.fraSTK = New System.Windows.Forms.GroupBox
    Me.chkSTK = New System.Windows.Forms.CheckBox
    Me.cmbSTKServer = New System.Windows.Forms.ComboBox
    Me.lblSTKServer = New System.Windows.Forms.Label
    Me.fraDTA = New System.Windows.Forms.GroupBox
    Me.chkDTA = New System.Windows.Forms.CheckBox
    Me.cmbDTAServer = New System.Windows.Forms.ComboBox
    Me.lblDTAServer = New System.Windows.Forms.Label
    Me.fraSHR = New System.Windows.Forms.GroupBox
    Me.chkSHR = New System.Windows.Forms.CheckBox
    Me.cmdSHRPhotoBrowse = New System.Windows.Forms.Button
    Me.lblSHRPhoto = New System.Windows.Forms.Label
    Me.txtSHRPhoto = New System.Windows.Forms.TextBox
    Me.fraId.SuspendLayout()
    CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.fraCRM.SuspendLayout()
    Me.fraGSL.SuspendLayout()
    Me.fraSTK.SuspendLayout()
    Me.fraDTA.SuspendLayout()
    Me.fraSHR.SuspendLayout()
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
    Me.cmdCancel.Location = New System.Drawing.Point(643, 504)
    Me.cmdCancel.Name = "cmdCancel"
    Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
    Me.cmdCancel.TabIndex = 22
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
    Me.cmdOK.Location = New System.Drawing.Point(555, 504)
    Me.cmdOK.Name = "cmdOK"
    Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdOK.Size = New System.Drawing.Size(80, 27)
    Me.cmdOK.TabIndex = 21
    Me.cmdOK.Text = "&OK"
    Me.cmdOK.UseVisualStyleBackColor = True
    '
    'fraId
    '
    Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fraId.BackColor = System.Drawing.SystemColors.Control
    Me.fraId.Controls.Add(Me.mskCode)
    Me.fraId.Controls.Add(Me.lblCodeValue)
    Me.fraId.Controls.Add(Me.lblCode)
    Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.fraId.Location = New System.Drawing.Point(11, 11)
    Me.fraId.Name = "fraId"
    Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.fraId.Size = New System.Drawing.Size(712, 65)
    Me.fraId.TabIndex = 12
    Me.fraId.TabStop = False
    Me.fraId.Text = "Identify"
    Me.fraId.UseCompatibleTextRendering = True
    '
    'mskCode
    '
    Me.mskCode.BackColor = System.Drawing.SystemColors.Window
    Me.mskCode.BorderStyle = CType(1, Short)
    Me.mskCode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.mskCode.FontBold = False
    Me.mskCode.FontSize = CType(10, Short)
    Me.mskCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.mskCode.GEnabled = True
    Me.mskCode.Location = New System.Drawing.Point(144, 29)
    Me.mskCode.Mask = "AAAAA"
    Me.mskCode.MaxLength = CType(0, Short)
    Me.mskCode.Name = "mskCode"
    Me.mskCode.PasswordChar = Nothing
    Me.mskCode.PromptInclude = False
    Me.mskCode.Size = New System.Drawing.Size(73, 23)
    Me.mskCode.TabIndex = 1
    Me.mskCode.UpperLower = False
    '
    'lblCodeValue
    '
    Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
    Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.lblCodeValue.Location = New System.Drawing.Point(139, 29)
    Me.lblCodeValue.Name = "lblCodeValue"
    Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblCodeValue.Size = New System.Drawing.Size(77, 16)
    Me.lblCodeValue.TabIndex = 2
    Me.lblCodeValue.Text = "WWWWW"
    '
    'lblCode
    '
    Me.lblCode.BackColor = System.Drawing.SystemColors.Control
    Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblCode.Location = New System.Drawing.Point(14, 29)
    Me.lblCode.Name = "lblCode"
    Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblCode.Size = New System.Drawing.Size(55, 16)
    Me.lblCode.TabIndex = 0
    Me.lblCode.Text = "Kode :"
    '
    'lblLabel
    '
    Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
    Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblLabel.Location = New System.Drawing.Point(25, 89)
    Me.lblLabel.Name = "lblLabel"
    Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblLabel.Size = New System.Drawing.Size(59, 16)
    Me.lblLabel.TabIndex = 13
    Me.lblLabel.Text = "Label :"
    '
    'mskLabel
    '
    Me.mskLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.mskLabel.BackColor = System.Drawing.SystemColors.Window
    Me.mskLabel.BorderStyle = CType(1, Short)
    Me.mskLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.mskLabel.FontBold = False
    Me.mskLabel.FontSize = CType(10, Short)
    Me.mskLabel.GEnabled = True
    Me.mskLabel.Location = New System.Drawing.Point(155, 89)
    Me.mskLabel.Mask = Nothing
    Me.mskLabel.MaxLength = CType(64, Short)
    Me.mskLabel.Name = "mskLabel"
    Me.mskLabel.PasswordChar = Nothing
    Me.mskLabel.PromptInclude = False
    Me.mskLabel.Size = New System.Drawing.Size(560, 23)
    Me.mskLabel.TabIndex = 14
    Me.mskLabel.UpperLower = True
    '
    'fraCRM
    '
    Me.fraCRM.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fraCRM.Controls.Add(Me.chkCRM)
    Me.fraCRM.Controls.Add(Me.cmbCRMServer)
    Me.fraCRM.Controls.Add(Me.cmdCRMPhotoBrowse)
    Me.fraCRM.Controls.Add(Me.lblCRMPhoto)
    Me.fraCRM.Controls.Add(Me.txtCRMPhoto)
    Me.fraCRM.Controls.Add(Me.lblCRMServer)
    Me.fraCRM.Location = New System.Drawing.Point(14, 124)
    Me.fraCRM.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me.fraCRM.Name = "fraCRM"
    Me.fraCRM.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me.fraCRM.Size = New System.Drawing.Size(701, 80)
    Me.fraCRM.TabIndex = 24
    Me.fraCRM.TabStop = False
    Me.fraCRM.Text = "fraCRM"
    '
    'chkCRM
    '
    Me.chkCRM.AutoSize = True
    Me.chkCRM.Location = New System.Drawing.Point(14, 23)
    Me.chkCRM.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me.chkCRM.Name = "chkCRM"
    Me.chkCRM.Size = New System.Drawing.Size(72, 20)
    Me.chkCRM.TabIndex = 26
    Me.chkCRM.Text = "Enabled"
    Me.chkCRM.UseVisualStyleBackColor = True
    '
    'cmbCRMServer
    '
    Me.cmbCRMServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmbCRMServer.FormattingEnabled = True
    Me.cmbCRMServer.Location = New System.Drawing.Point(266, 16)
    Me.cmbCRMServer.Name = "cmbCRMServer"
    Me.cmbCRMServer.Size = New System.Drawing.Size(429, 24)
    Me.cmbCRMServer.TabIndex = 6
    '
    'cmdCRMPhotoBrowse
    '
    Me.cmdCRMPhotoBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdCRMPhotoBrowse.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdCRMPhotoBrowse.Location = New System.Drawing.Point(667, 47)
    Me.cmdCRMPhotoBrowse.Name = "cmdCRMPhotoBrowse"
    Me.cmdCRMPhotoBrowse.Size = New System.Drawing.Size(28, 22)
    Me.cmdCRMPhotoBrowse.TabIndex = 5
    Me.cmdCRMPhotoBrowse.Text = "..."
    Me.cmdCRMPhotoBrowse.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.cmdCRMPhotoBrowse.UseVisualStyleBackColor = True
    '
    'lblCRMPhoto
    '
    Me.lblCRMPhoto.AutoSize = True
    Me.lblCRMPhoto.Location = New System.Drawing.Point(136, 49)
    Me.lblCRMPhoto.Name = "lblCRMPhoto"
    Me.lblCRMPhoto.Size = New System.Drawing.Size(69, 16)
    Me.lblCRMPhoto.TabIndex = 4
    Me.lblCRMPhoto.Text = "Photo Path"
    '
    'txtCRMPhoto
    '
    Me.txtCRMPhoto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtCRMPhoto.Location = New System.Drawing.Point(266, 46)
    Me.txtCRMPhoto.Name = "txtCRMPhoto"
    Me.txtCRMPhoto.Size = New System.Drawing.Size(395, 23)
    Me.txtCRMPhoto.TabIndex = 3
    '
    'lblCRMServer
    '
    Me.lblCRMServer.AutoSize = True
    Me.lblCRMServer.Location = New System.Drawing.Point(138, 23)
    Me.lblCRMServer.Name = "lblCRMServer"
    Me.lblCRMServer.Size = New System.Drawing.Size(87, 16)
    Me.lblCRMServer.TabIndex = 1
    Me.lblCRMServer.Text = "Server name:"
    '
    'fraGSL
    '
    Me.fraGSL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fraGSL.Controls.Add(Me.chkGSL)
    Me.fraGSL.Controls.Add(Me.cmbGSLServer)
    Me.fraGSL.Controls.Add(Me.lblGSLServer)
    Me.fraGSL.Location = New System.Drawing.Point(14, 219)
    Me.fraGSL.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me.fraGSL.Name = "fraGSL"
    Me.fraGSL.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me.fraGSL.Size = New System.Drawing.Size(701, 55)
    Me.fraGSL.TabIndex = 25
    Me.fraGSL.TabStop = False
    Me.fraGSL.Text = "fraGSL"
    '
    'chkGSL
    '
    Me.chkGSL.AutoSize = True
    Me.chkGSL.Location = New System.Drawing.Point(14, 23)
    Me.chkGSL.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me.chkGSL.Name = "chkGSL"
    Me.chkGSL.Size = New System.Drawing.Size(72, 20)
    Me.chkGSL.TabIndex = 26
    Me.chkGSL.Text = "Enabled"
    Me.chkGSL.UseVisualStyleBackColor = True
    '
    'cmbGSLServer
    '
    Me.cmbGSLServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmbGSLServer.FormattingEnabled = True
    Me.cmbGSLServer.Location = New System.Drawing.Point(266, 16)
    Me.cmbGSLServer.Name = "cmbGSLServer"
    Me.cmbGSLServer.Size = New System.Drawing.Size(429, 24)
    Me.cmbGSLServer.TabIndex = 6
    '
    'lblGSLServer
    '
    Me.lblGSLServer.AutoSize = True
    Me.lblGSLServer.Location = New System.Drawing.Point(138, 23)
    Me.lblGSLServer.Name = "lblGSLServer"
    Me.lblGSLServer.Size = New System.Drawing.Size(87, 16)
    Me.lblGSLServer.TabIndex = 1
    Me.lblGSLServer.Text = "Server name:"
    '
    'fraSTK
    '
    Me.fraSTK.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fraSTK.Controls.Add(Me.chkSTK)
    Me.fraSTK.Controls.Add(Me.cmbSTKServer)
    Me.fraSTK.Controls.Add(Me.lblSTKServer)
    Me.fraSTK.Location = New System.Drawing.Point(14, 294)
    Me.fraSTK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me.fraSTK.Name = "fraSTK"
    Me.fraSTK.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me.fraSTK.Size = New System.Drawing.Size(701, 55)
    Me.fraSTK.TabIndex = 27
    Me.fraSTK.TabStop = False
    Me.fraSTK.Text = "fraSTK"
    '
    'chkSTK
    '
    Me.chkSTK.AutoSize = True
    Me.chkSTK.Location = New System.Drawing.Point(14, 23)
    Me.chkSTK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me.chkSTK.Name = "chkSTK"
    Me.chkSTK.Size = New System.Drawing.Size(72, 20)
    Me.chkSTK.TabIndex = 26
    Me.chkSTK.Text = "Enabled"
    Me.chkSTK.UseVisualStyleBackColor = True
    '
    'cmbSTKServer
    '
    Me.cmbSTKServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmbSTKServer.FormattingEnabled = True
    Me.cmbSTKServer.Location = New System.Drawing.Point(266, 16)
    Me.cmbSTKServer.Name = "cmbSTKServer"
    Me.cmbSTKServer.Size = New System.Drawing.Size(429, 24)
    Me.cmbSTKServer.TabIndex = 6
    '
    'lblSTKServer
    '
    Me.lblSTKServer.AutoSize = True
    Me.lblSTKServer.Location = New System.Drawing.Point(138, 23)
    Me.lblSTKServer.Name = "lblSTKServer"
    Me.lblSTKServer.Size = New System.Drawing.Size(87, 16)
    Me.lblSTKServer.TabIndex = 1
    Me.lblSTKServer.Text = "Server name:"
    '
    'fraDTA
    '
    Me.fraDTA.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fraDTA.Controls.Add(Me.chkDTA)
    Me.fraDTA.Controls.Add(Me.cmbDTAServer)
    Me.fraDTA.Controls.Add(Me.lblDTAServer)
    Me.fraDTA.Location = New System.Drawing.Point(14, 364)
    Me.fraDTA.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me.fraDTA.Name = "fraDTA"
    Me.fraDTA.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me.fraDTA.Size = New System.Drawing.Size(701, 55)
    Me.fraDTA.TabIndex = 28
    Me.fraDTA.TabStop = False
    Me.fraDTA.Text = "fraDTA"
    '
    'chkDTA
    '
    Me.chkDTA.AutoSize = True
    Me.chkDTA.Location = New System.Drawing.Point(14, 23)
    Me.chkDTA.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me.chkDTA.Name = "chkDTA"
    Me.chkDTA.Size = New System.Drawing.Size(72, 20)
    Me.chkDTA.TabIndex = 26
    Me.chkDTA.Text = "Enabled"
    Me.chkDTA.UseVisualStyleBackColor = True
    '
    'cmbDTAServer
    '
    Me.cmbDTAServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmbDTAServer.FormattingEnabled = True
    Me.cmbDTAServer.Location = New System.Drawing.Point(266, 16)
    Me.cmbDTAServer.Name = "cmbDTAServer"
    Me.cmbDTAServer.Size = New System.Drawing.Size(429, 24)
    Me.cmbDTAServer.TabIndex = 6
    '
    'lblDTAServer
    '
    Me.lblDTAServer.AutoSize = True
    Me.lblDTAServer.Location = New System.Drawing.Point(138, 23)
    Me.lblDTAServer.Name = "lblDTAServer"
    Me.lblDTAServer.Size = New System.Drawing.Size(87, 16)
    Me.lblDTAServer.TabIndex = 1
    Me.lblDTAServer.Text = "Server name:"
    '
    'fraSHR
    '
    Me.fraSHR.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fraSHR.Controls.Add(Me.chkSHR)
    Me.fraSHR.Controls.Add(Me.cmdSHRPhotoBrowse)
    Me.fraSHR.Controls.Add(Me.lblSHRPhoto)
    Me.fraSHR.Controls.Add(Me.txtSHRPhoto)
    Me.fraSHR.Location = New System.Drawing.Point(14, 437)
    Me.fraSHR.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me.fraSHR.Name = "fraSHR"
    Me.fraSHR.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me.fraSHR.Size = New System.Drawing.Size(701, 55)
    Me.fraSHR.TabIndex = 29
    Me.fraSHR.TabStop = False
    Me.fraSHR.Text = "fraSHR"
    '
    'chkSHR
    '
    Me.chkSHR.AutoSize = True
    Me.chkSHR.Location = New System.Drawing.Point(14, 23)
    Me.chkSHR.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
    Me.chkSHR.Name = "chkSHR"
    Me.chkSHR.Size = New System.Drawing.Size(72, 20)
    Me.chkSHR.TabIndex = 26
    Me.chkSHR.Text = "Enabled"
    Me.chkSHR.UseVisualStyleBackColor = True
    '
    'cmdSHRPhotoBrowse
    '
    Me.cmdSHRPhotoBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdSHRPhotoBrowse.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdSHRPhotoBrowse.Location = New System.Drawing.Point(667, 18)
    Me.cmdSHRPhotoBrowse.Name = "cmdSHRPhotoBrowse"
    Me.cmdSHRPhotoBrowse.Size = New System.Drawing.Size(28, 22)
    Me.cmdSHRPhotoBrowse.TabIndex = 5
    Me.cmdSHRPhotoBrowse.Text = "..."
    Me.cmdSHRPhotoBrowse.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.cmdSHRPhotoBrowse.UseVisualStyleBackColor = True
    '
    'lblSHRPhoto
    '
    Me.lblSHRPhoto.AutoSize = True
    Me.lblSHRPhoto.Location = New System.Drawing.Point(139, 20)
    Me.lblSHRPhoto.Name = "lblSHRPhoto"
    Me.lblSHRPhoto.Size = New System.Drawing.Size(69, 16)
    Me.lblSHRPhoto.TabIndex = 4
    Me.lblSHRPhoto.Text = "Photo Path"
    '
    'txtSHRPhoto
    '
    Me.txtSHRPhoto.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtSHRPhoto.Location = New System.Drawing.Point(269, 17)
    Me.txtSHRPhoto.Name = "txtSHRPhoto"
    Me.txtSHRPhoto.Size = New System.Drawing.Size(392, 23)
    Me.txtSHRPhoto.TabIndex = 3
    '
    'mdiSiteProfile
    '
    Me.AcceptButton = Me.cmdOK
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
    Me.CancelButton = Me.cmdCancel
    Me.ClientSize = New System.Drawing.Size(735, 543)
    Me.Controls.Add(Me.fraSHR)
    Me.Controls.Add(Me.fraDTA)
    Me.Controls.Add(Me.fraSTK)
    Me.Controls.Add(Me.fraGSL)
    Me.Controls.Add(Me.fraCRM)
    Me.Controls.Add(Me.cmdCancel)
    Me.Controls.Add(Me.cmdOK)
    Me.Controls.Add(Me.fraId)
    Me.Controls.Add(Me.mskLabel)
    Me.Controls.Add(Me.lblLabel)
    Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.MinimumSize = New System.Drawing.Size(500, 577)
    Me.Name = "mdiSiteProfile"
    Me.ShowIcon = False
    Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "mdiSiteProfile"
    Me.fraId.ResumeLayout(False)
    CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.fraCRM.ResumeLayout(False)
    Me.fraCRM.PerformLayout()
    Me.fraGSL.ResumeLayout(False)
    Me.fraGSL.PerformLayout()
    Me.fraSTK.ResumeLayout(False)
    Me.fraSTK.PerformLayout()
    Me.fraDTA.ResumeLayout(False)
    Me.fraDTA.PerformLayout()
    Me.fraSHR.ResumeLayout(False)
    Me.fraSHR.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Public WithEvents cmdCancel As System.Windows.Forms.Button
  Public WithEvents cmdOK As System.Windows.Forms.Button
  Public WithEvents fraId As System.Windows.Forms.GroupBox
  Public WithEvents mskCode As GXMask.GMask
  Public WithEvents lblCodeValue As System.Windows.Forms.Label
  Public WithEvents lblCode As System.Windows.Forms.Label
  Public WithEvents lblLabel As System.Windows.Forms.Label
  Public WithEvents mskLabel As GXMask.GMask
  Friend WithEvents fraCRM As System.Windows.Forms.GroupBox
  Friend WithEvents cmbCRMServer As System.Windows.Forms.ComboBox
  Friend WithEvents cmdCRMPhotoBrowse As System.Windows.Forms.Button
  Friend WithEvents lblCRMPhoto As System.Windows.Forms.Label
  Friend WithEvents txtCRMPhoto As System.Windows.Forms.TextBox
  Friend WithEvents lblCRMServer As System.Windows.Forms.Label
  Friend WithEvents chkCRM As System.Windows.Forms.CheckBox
  Friend WithEvents fraGSL As System.Windows.Forms.GroupBox
  Friend WithEvents chkGSL As System.Windows.Forms.CheckBox
  Friend WithEvents cmbGSLServer As System.Windows.Forms.ComboBox
  Friend WithEvents lblGSLServer As System.Windows.Forms.Label
  Friend WithEvents fraSTK As System.Windows.Forms.GroupBox
  Friend WithEvents chkSTK As System.Windows.Forms.CheckBox
  Friend WithEvents cmbSTKServer As System.Windows.Forms.ComboBox
  Friend WithEvents lblSTKServer As System.Windows.Forms.Label
  Friend WithEvents fraDTA As System.Windows.Forms.GroupBox
  Friend WithEvents chkDTA As System.Windows.Forms.CheckBox
  Friend WithEvents cmbDTAServer As System.Windows.Forms.ComboBox
  Friend WithEvents lblDTAServer As System.Windows.Forms.Label
  Friend WithEvents fraSHR As System.Windows.Forms.GroupBox
  Friend WithEvents chkSHR As System.Windows.Forms.CheckBox
  Friend WithEvents cmdSHRPhotoBrowse As System.Windows.Forms.Button
  Friend WithEvents lblSHRPhoto As System.Windows.Forms.Label
  Friend WithEvents txtSHRPhoto As System.Windows.Forms.TextBox
End Class

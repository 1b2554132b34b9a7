<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewCalendar
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents mskLabel As GXMask.GMask
    Public WithEvents mskCode As GXMask.GMask
    Public WithEvents picCal As System.Windows.Forms.PictureBox
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents fraId As System.Windows.Forms.GroupBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents lblType As System.Windows.Forms.Label
    Public WithEvents lblLabel As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewCalendar))
Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
Me.mskLabel = New GXMask.GMask
Me.fraId = New System.Windows.Forms.GroupBox
Me.mskCode = New GXMask.GMask
Me.picCal = New System.Windows.Forms.PictureBox
Me.lblCode = New System.Windows.Forms.Label
Me.cmdCancel = New System.Windows.Forms.Button
Me.cmdOK = New System.Windows.Forms.Button
Me.lblType = New System.Windows.Forms.Label
Me.lblLabel = New System.Windows.Forms.Label
CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
Me.fraId.SuspendLayout()
CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.picCal, System.ComponentModel.ISupportInitialize).BeginInit()
Me.SuspendLayout()
'
'mskLabel
'
Me.mskLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
Me.mskLabel.BackColor = System.Drawing.SystemColors.Window
Me.mskLabel.BorderStyle = 1
Me.mskLabel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.mskLabel.FontBold = False
Me.mskLabel.FontSize = 10
Me.mskLabel.GEnabled = True
Me.mskLabel.Location = New System.Drawing.Point(82, 89)
Me.mskLabel.Mask = Nothing
Me.mskLabel.MaxLength = 64
Me.mskLabel.Name = "mskLabel"
Me.mskLabel.PasswordChar = Nothing
Me.mskLabel.PromptInclude = False
Me.mskLabel.Size = New System.Drawing.Size(388, 23)
Me.mskLabel.TabIndex = 3
Me.mskLabel.UpperLower = True
'
'fraId
'
Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
Me.fraId.BackColor = System.Drawing.SystemColors.Control
Me.fraId.Controls.Add(Me.mskCode)
Me.fraId.Controls.Add(Me.picCal)
Me.fraId.Controls.Add(Me.lblCode)
Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.fraId.Location = New System.Drawing.Point(6, 7)
Me.fraId.Name = "fraId"
Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.fraId.Size = New System.Drawing.Size(464, 65)
Me.fraId.TabIndex = 0
Me.fraId.TabStop = False
Me.fraId.Text = "Identification"
Me.fraId.UseCompatibleTextRendering = True
'
'mskCode
'
Me.mskCode.BackColor = System.Drawing.SystemColors.Window
Me.mskCode.BorderStyle = 1
Me.mskCode.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.mskCode.FontBold = False
Me.mskCode.FontSize = 10
Me.mskCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
Me.mskCode.GEnabled = True
Me.mskCode.Location = New System.Drawing.Point(76, 28)
Me.mskCode.Mask = "AAAAA"
Me.mskCode.MaxLength = 0
Me.mskCode.Name = "mskCode"
Me.mskCode.PasswordChar = Nothing
Me.mskCode.PromptInclude = False
Me.mskCode.Size = New System.Drawing.Size(73, 23)
Me.mskCode.TabIndex = 1
Me.mskCode.UpperLower = False
'
'picCal
'
Me.picCal.Cursor = System.Windows.Forms.Cursors.Default
Me.picCal.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.picCal.ForeColor = System.Drawing.SystemColors.WindowText
Me.picCal.Image = CType(resources.GetObject("picCal.Image"), System.Drawing.Image)
Me.picCal.Location = New System.Drawing.Point(420, 20)
Me.picCal.Name = "picCal"
Me.picCal.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.picCal.Size = New System.Drawing.Size(33, 33)
Me.picCal.TabIndex = 8
Me.picCal.TabStop = False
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
'cmdCancel
'
Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdCancel.Location = New System.Drawing.Point(390, 145)
Me.cmdCancel.Name = "cmdCancel"
Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
Me.cmdCancel.TabIndex = 6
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
Me.cmdOK.Location = New System.Drawing.Point(304, 145)
Me.cmdOK.Name = "cmdOK"
Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdOK.Size = New System.Drawing.Size(80, 27)
Me.cmdOK.TabIndex = 5
Me.cmdOK.Text = "&OK"
Me.cmdOK.UseVisualStyleBackColor = True
'
'lblType
'
Me.lblType.BackColor = System.Drawing.SystemColors.Control
Me.lblType.Cursor = System.Windows.Forms.Cursors.Default
Me.lblType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblType.ForeColor = System.Drawing.SystemColors.ControlText
Me.lblType.Location = New System.Drawing.Point(237, 95)
Me.lblType.Name = "lblType"
Me.lblType.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblType.Size = New System.Drawing.Size(41, 21)
Me.lblType.TabIndex = 4
Me.lblType.Text = "&Type :"
Me.lblType.Visible = False
'
'lblLabel
'
Me.lblLabel.AutoSize = True
Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
Me.lblLabel.Location = New System.Drawing.Point(19, 92)
Me.lblLabel.Name = "lblLabel"
Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblLabel.Size = New System.Drawing.Size(53, 16)
Me.lblLabel.TabIndex = 2
Me.lblLabel.Text = "&Libellé :"
'
'frmNewCalendar
'
Me.AcceptButton = Me.cmdOK
Me.BackColor = System.Drawing.SystemColors.Control
Me.CancelButton = Me.cmdCancel
Me.ClientSize = New System.Drawing.Size(479, 181)
Me.Controls.Add(Me.mskLabel)
Me.Controls.Add(Me.fraId)
Me.Controls.Add(Me.cmdCancel)
Me.Controls.Add(Me.cmdOK)
Me.Controls.Add(Me.lblType)
Me.Controls.Add(Me.lblLabel)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
Me.Location = New System.Drawing.Point(3, 22)
Me.MaximizeBox = False
Me.MinimizeBox = False
Me.MinimumSize = New System.Drawing.Size(487, 215)
Me.Name = "frmNewCalendar"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.ShowInTaskbar = False
Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
Me.Text = "Nouveau calendrier"
CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
Me.fraId.ResumeLayout(False)
Me.fraId.PerformLayout()
CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.picCal, System.ComponentModel.ISupportInitialize).EndInit()
Me.ResumeLayout(False)
Me.PerformLayout()

End Sub
#End Region 
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class mdiSupportType
#Region "Windows Form Designer generated code "
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Private components As System.ComponentModel.IContainer
	Public WithEvents lblCode As System.Windows.Forms.Label
	Public WithEvents mskCode As System.Windows.Forms.TextBox
	Public WithEvents lblCodeValue As System.Windows.Forms.Label
	Public WithEvents lblLabel As System.Windows.Forms.Label
	Public WithEvents mskLabel As System.Windows.Forms.TextBox
	Public WithEvents lblKind As System.Windows.Forms.Label
	Public WithEvents cmbKind As System.Windows.Forms.ComboBox
	Public WithEvents lblEraseLength As System.Windows.Forms.Label
	Public WithEvents mskEraseLength As System.Windows.Forms.TextBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.lblCode = New System.Windows.Forms.Label
		Me.mskCode = New System.Windows.Forms.TextBox
		Me.lblCodeValue = New System.Windows.Forms.Label
		Me.lblLabel = New System.Windows.Forms.Label
		Me.mskLabel = New System.Windows.Forms.TextBox
		Me.lblKind = New System.Windows.Forms.Label
		Me.cmbKind = New System.Windows.Forms.ComboBox
		Me.lblEraseLength = New System.Windows.Forms.Label
		Me.mskEraseLength = New System.Windows.Forms.TextBox
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'lblCode
		'
		Me.lblCode.Location = New System.Drawing.Point(12, 15)
		Me.lblCode.Name = "lblCode"
		Me.lblCode.Size = New System.Drawing.Size(110, 20)
		'
		'mskCode
		'
		Me.mskCode.Location = New System.Drawing.Point(130, 12)
		Me.mskCode.Name = "mskCode"
		Me.mskCode.Size = New System.Drawing.Size(80, 20)
		'
		'lblCodeValue
		'
		Me.lblCodeValue.Location = New System.Drawing.Point(130, 15)
		Me.lblCodeValue.Name = "lblCodeValue"
		Me.lblCodeValue.Size = New System.Drawing.Size(120, 20)
		Me.lblCodeValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		'
		'lblLabel
		'
		Me.lblLabel.Location = New System.Drawing.Point(12, 45)
		Me.lblLabel.Name = "lblLabel"
		Me.lblLabel.Size = New System.Drawing.Size(110, 20)
		'
		'mskLabel
		'
		Me.mskLabel.Location = New System.Drawing.Point(130, 42)
		Me.mskLabel.Name = "mskLabel"
		Me.mskLabel.Size = New System.Drawing.Size(240, 20)
		'
		'lblKind
		'
		Me.lblKind.Location = New System.Drawing.Point(12, 75)
		Me.lblKind.Name = "lblKind"
		Me.lblKind.Size = New System.Drawing.Size(110, 20)
		'
		'cmbKind
		'
		Me.cmbKind.Location = New System.Drawing.Point(130, 72)
		Me.cmbKind.Name = "cmbKind"
		Me.cmbKind.Size = New System.Drawing.Size(160, 21)
		Me.cmbKind.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		'
		'lblEraseLength
		'
		Me.lblEraseLength.Location = New System.Drawing.Point(12, 105)
		Me.lblEraseLength.Name = "lblEraseLength"
		Me.lblEraseLength.Size = New System.Drawing.Size(110, 20)
		'
		'mskEraseLength
		'
		Me.mskEraseLength.Location = New System.Drawing.Point(130, 102)
		Me.mskEraseLength.Name = "mskEraseLength"
		Me.mskEraseLength.Size = New System.Drawing.Size(80, 20)
		'
		'cmdOK
		'
		Me.cmdOK.Location = New System.Drawing.Point(190, 140)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(85, 27)
		'
		'cmdCancel
		'
		Me.cmdCancel.Location = New System.Drawing.Point(285, 140)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(85, 27)
		'
		'mdiSupportType
		'
		Me.ClientSize = New System.Drawing.Size(384, 180)
		Me.Controls.Add(Me.lblCode)
		Me.Controls.Add(Me.mskCode)
		Me.Controls.Add(Me.lblCodeValue)
		Me.Controls.Add(Me.lblLabel)
		Me.Controls.Add(Me.mskLabel)
		Me.Controls.Add(Me.lblKind)
		Me.Controls.Add(Me.cmbKind)
		Me.Controls.Add(Me.lblEraseLength)
		Me.Controls.Add(Me.mskEraseLength)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.Name = "mdiSupportType"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
End Class

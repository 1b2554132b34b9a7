<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class mdiUnit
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
	Public WithEvents lblCodeValue As System.Windows.Forms.Label
	Public WithEvents lblLabel As System.Windows.Forms.Label
	Public WithEvents mskLabel As System.Windows.Forms.TextBox
	Public WithEvents lblRefUnit As System.Windows.Forms.Label
	Public WithEvents cmbRefUnit As System.Windows.Forms.ComboBox
	Public WithEvents lblNumberOfRefUnit As System.Windows.Forms.Label
	Public WithEvents mskNumberOfRefUnit As System.Windows.Forms.TextBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.lblCode = New System.Windows.Forms.Label
		Me.lblCodeValue = New System.Windows.Forms.Label
		Me.lblLabel = New System.Windows.Forms.Label
		Me.mskLabel = New System.Windows.Forms.TextBox
		Me.lblRefUnit = New System.Windows.Forms.Label
		Me.cmbRefUnit = New System.Windows.Forms.ComboBox
		Me.lblNumberOfRefUnit = New System.Windows.Forms.Label
		Me.mskNumberOfRefUnit = New System.Windows.Forms.TextBox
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
		'lblRefUnit
		'
		Me.lblRefUnit.Location = New System.Drawing.Point(12, 75)
		Me.lblRefUnit.Name = "lblRefUnit"
		Me.lblRefUnit.Size = New System.Drawing.Size(110, 20)
		'
		'cmbRefUnit
		'
		Me.cmbRefUnit.Location = New System.Drawing.Point(130, 72)
		Me.cmbRefUnit.Name = "cmbRefUnit"
		Me.cmbRefUnit.Size = New System.Drawing.Size(160, 21)
		Me.cmbRefUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		'
		'lblNumberOfRefUnit
		'
		Me.lblNumberOfRefUnit.Location = New System.Drawing.Point(12, 105)
		Me.lblNumberOfRefUnit.Name = "lblNumberOfRefUnit"
		Me.lblNumberOfRefUnit.Size = New System.Drawing.Size(110, 20)
		'
		'mskNumberOfRefUnit
		'
		Me.mskNumberOfRefUnit.Location = New System.Drawing.Point(130, 102)
		Me.mskNumberOfRefUnit.Name = "mskNumberOfRefUnit"
		Me.mskNumberOfRefUnit.Size = New System.Drawing.Size(80, 20)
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
		'mdiUnit
		'
		Me.ClientSize = New System.Drawing.Size(384, 180)
		Me.Controls.Add(Me.lblCode)
		Me.Controls.Add(Me.lblCodeValue)
		Me.Controls.Add(Me.lblLabel)
		Me.Controls.Add(Me.mskLabel)
		Me.Controls.Add(Me.lblRefUnit)
		Me.Controls.Add(Me.cmbRefUnit)
		Me.Controls.Add(Me.lblNumberOfRefUnit)
		Me.Controls.Add(Me.mskNumberOfRefUnit)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.Name = "mdiUnit"
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmNewParamTicket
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
	Public WithEvents lblTicket As System.Windows.Forms.Label
	Public WithEvents cmbTicket As System.Windows.Forms.ComboBox
	Public WithEvents lblPriceGroup As System.Windows.Forms.Label
	Public WithEvents GComboPriceGroup As GXComboBox.GComboBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.lblTicket = New System.Windows.Forms.Label
		Me.cmbTicket = New System.Windows.Forms.ComboBox
		Me.lblPriceGroup = New System.Windows.Forms.Label
		Me.GComboPriceGroup = New GXComboBox.GComboBox
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'lblTicket
		'
		Me.lblTicket.Location = New System.Drawing.Point(12, 15)
		Me.lblTicket.Name = "lblTicket"
		Me.lblTicket.Size = New System.Drawing.Size(110, 20)
		'
		'cmbTicket
		'
		Me.cmbTicket.Location = New System.Drawing.Point(130, 12)
		Me.cmbTicket.Name = "cmbTicket"
		Me.cmbTicket.Size = New System.Drawing.Size(240, 21)
		Me.cmbTicket.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		'
		'lblPriceGroup
		'
		Me.lblPriceGroup.Location = New System.Drawing.Point(12, 45)
		Me.lblPriceGroup.Name = "lblPriceGroup"
		Me.lblPriceGroup.Size = New System.Drawing.Size(110, 20)
		'
		'GComboPriceGroup
		'
		Me.GComboPriceGroup.Location = New System.Drawing.Point(130, 42)
		Me.GComboPriceGroup.Name = "GComboPriceGroup"
		Me.GComboPriceGroup.Size = New System.Drawing.Size(240, 21)
		'
		'cmdOK
		'
		Me.cmdOK.Location = New System.Drawing.Point(190, 80)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(85, 27)
		'
		'cmdCancel
		'
		Me.cmdCancel.Location = New System.Drawing.Point(285, 80)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(85, 27)
		'
		'frmNewParamTicket
		'
		Me.ClientSize = New System.Drawing.Size(384, 120)
		Me.Controls.Add(Me.lblTicket)
		Me.Controls.Add(Me.cmbTicket)
		Me.Controls.Add(Me.lblPriceGroup)
		Me.Controls.Add(Me.GComboPriceGroup)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdCancel)
		Me.Name = "frmNewParamTicket"
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.AcceptButton = Me.cmdOK
		Me.CancelButton = Me.cmdCancel
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region
End Class

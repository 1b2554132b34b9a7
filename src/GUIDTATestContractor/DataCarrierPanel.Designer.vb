<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataCarrierPanel
  Inherits System.Windows.Forms.UserControl

  'UserControl overrides dispose to clean up the component list.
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
    Me.txtSerialNumber = New System.Windows.Forms.TextBox
    Me.txtLuhnNumber = New System.Windows.Forms.TextBox
    Me.txtChipId = New System.Windows.Forms.TextBox
    Me.SuspendLayout()
    '
    'txtSerialNumber
    '
    Me.txtSerialNumber.Location = New System.Drawing.Point(24, 0)
    Me.txtSerialNumber.MaxLength = 20
    Me.txtSerialNumber.Name = "txtSerialNumber"
    Me.txtSerialNumber.Size = New System.Drawing.Size(133, 20)
    Me.txtSerialNumber.TabIndex = 5
    Me.txtSerialNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtLuhnNumber
    '
    Me.txtLuhnNumber.Location = New System.Drawing.Point(159, 0)
    Me.txtLuhnNumber.MaxLength = 1
    Me.txtLuhnNumber.Name = "txtLuhnNumber"
    Me.txtLuhnNumber.Size = New System.Drawing.Size(23, 20)
    Me.txtLuhnNumber.TabIndex = 6
    Me.txtLuhnNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtChipId
    '
    Me.txtChipId.Location = New System.Drawing.Point(0, 0)
    Me.txtChipId.MaxLength = 2
    Me.txtChipId.Name = "txtChipId"
    Me.txtChipId.Size = New System.Drawing.Size(22, 20)
    Me.txtChipId.TabIndex = 4
    Me.txtChipId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'DataCarrierPanel
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.txtSerialNumber)
    Me.Controls.Add(Me.txtLuhnNumber)
    Me.Controls.Add(Me.txtChipId)
    Me.Name = "DataCarrierPanel"
    Me.Size = New System.Drawing.Size(185, 22)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents txtSerialNumber As System.Windows.Forms.TextBox
  Friend WithEvents txtLuhnNumber As System.Windows.Forms.TextBox
  Friend WithEvents txtChipId As System.Windows.Forms.TextBox

End Class

Imports System.ComponentModel
Imports GUIDevice.frmFiscalDevice


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFiscalDevice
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
	Private components As IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.chkEnabled = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.fraFiscalDevice = New System.Windows.Forms.GroupBox()
        Me.txtDeviceId = New System.Windows.Forms.TextBox()
        Me.txtCommunicationChannel = New System.Windows.Forms.TextBox()
        Me.lblDeviceId = New System.Windows.Forms.Label()
        Me.lblCommunicationChannel = New System.Windows.Forms.Label()
        Me.cmdServiceDialog = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.fraFiscalDevice.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkEnabled
        '
        Me.chkEnabled.AutoSize = True
        Me.chkEnabled.Location = New System.Drawing.Point(12, 13)
        Me.chkEnabled.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkEnabled.Name = "chkEnabled"
        Me.chkEnabled.Size = New System.Drawing.Size(126, 20)
        Me.chkEnabled.TabIndex = 3
        Me.chkEnabled.Text = "Use Cash Drawer"
        Me.chkEnabled.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(380, 119)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'fraFiscalDevice
        '
        Me.fraFiscalDevice.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraFiscalDevice.Controls.Add(Me.txtDeviceId)
        Me.fraFiscalDevice.Controls.Add(Me.txtCommunicationChannel)
        Me.fraFiscalDevice.Controls.Add(Me.lblDeviceId)
        Me.fraFiscalDevice.Controls.Add(Me.lblCommunicationChannel)
        Me.fraFiscalDevice.Controls.Add(Me.cmdServiceDialog)
        Me.fraFiscalDevice.Location = New System.Drawing.Point(2, 16)
        Me.fraFiscalDevice.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.fraFiscalDevice.Name = "fraFiscalDevice"
        Me.fraFiscalDevice.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.fraFiscalDevice.Size = New System.Drawing.Size(548, 96)
        Me.fraFiscalDevice.TabIndex = 5
        Me.fraFiscalDevice.TabStop = False
        '
        'txtDeviceId
        '
        Me.txtDeviceId.Location = New System.Drawing.Point(183, 51)
        Me.txtDeviceId.Name = "txtDeviceId"
        Me.txtDeviceId.Size = New System.Drawing.Size(73, 23)
        Me.txtDeviceId.TabIndex = 4
        '
        'txtCommunicationChannel
        '
        Me.txtCommunicationChannel.Location = New System.Drawing.Point(183, 22)
        Me.txtCommunicationChannel.Name = "txtCommunicationChannel"
        Me.txtCommunicationChannel.Size = New System.Drawing.Size(147, 23)
        Me.txtCommunicationChannel.TabIndex = 3
        '
        'lblDeviceId
        '
        Me.lblDeviceId.AutoSize = True
        Me.lblDeviceId.Location = New System.Drawing.Point(10, 54)
        Me.lblDeviceId.Name = "lblDeviceId"
        Me.lblDeviceId.Size = New System.Drawing.Size(69, 16)
        Me.lblDeviceId.TabIndex = 2
        Me.lblDeviceId.Text = "lblDeviceId"
        '
        'lblCommunicationChannel
        '
        Me.lblCommunicationChannel.AutoSize = True
        Me.lblCommunicationChannel.Location = New System.Drawing.Point(10, 25)
        Me.lblCommunicationChannel.Name = "lblCommunicationChannel"
        Me.lblCommunicationChannel.Size = New System.Drawing.Size(155, 16)
        Me.lblCommunicationChannel.TabIndex = 1
        Me.lblCommunicationChannel.Text = "lblCommunicationChannel"
        '
        'cmdServiceDialog
        '
        Me.cmdServiceDialog.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdServiceDialog.Location = New System.Drawing.Point(371, 20)
        Me.cmdServiceDialog.Name = "cmdServiceDialog"
        Me.cmdServiceDialog.Size = New System.Drawing.Size(171, 27)
        Me.cmdServiceDialog.TabIndex = 0
        Me.cmdServiceDialog.Text = "cmdServiceDialog"
        Me.cmdServiceDialog.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(470, 119)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmFiscalDevice
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(562, 158)
        Me.Controls.Add(Me.chkEnabled)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fraFiscalDevice)
        Me.Controls.Add(Me.cmdCancel)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFiscalDevice"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Fiscal Device"
        Me.fraFiscalDevice.ResumeLayout(False)
        Me.fraFiscalDevice.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkEnabled As System.Windows.Forms.CheckBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents fraFiscalDevice As System.Windows.Forms.GroupBox
    Friend WithEvents cmdServiceDialog As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtDeviceId As System.Windows.Forms.TextBox
    Friend WithEvents txtCommunicationChannel As System.Windows.Forms.TextBox
    Friend WithEvents lblDeviceId As System.Windows.Forms.Label
    Friend WithEvents lblCommunicationChannel As System.Windows.Forms.Label
End Class

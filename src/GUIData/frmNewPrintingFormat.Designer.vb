<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewPrintingFormat
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Public WithEvents fraId As System.Windows.Forms.GroupBox
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents mskCode As GXMask.GMask
    Public WithEvents lblLabel As System.Windows.Forms.Label
    Public WithEvents mskLabel As GXMask.GMask
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.fraId = New System.Windows.Forms.GroupBox
        Me.lblCode = New System.Windows.Forms.Label
        Me.mskCode = New GXMask.GMask
        Me.lblLabel = New System.Windows.Forms.Label
        Me.mskLabel = New GXMask.GMask
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.fraId.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraId
        '
        Me.fraId.Controls.Add(Me.lblCode)
        Me.fraId.Controls.Add(Me.mskCode)
        Me.fraId.Location = New System.Drawing.Point(9, 7)
        Me.fraId.Size = New System.Drawing.Size(454, 65)
        Me.fraId.TabIndex = 0
        Me.fraId.TabStop = False
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.Location = New System.Drawing.Point(12, 29)
        Me.lblCode.TabIndex = 0
        '
        'mskCode
        '
        Me.mskCode.Location = New System.Drawing.Point(99, 26)
        Me.mskCode.Mask = "AAAAA"
        Me.mskCode.Size = New System.Drawing.Size(73, 23)
        Me.mskCode.TabIndex = 1
        Me.mskCode.UpperLower = False
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.Location = New System.Drawing.Point(21, 89)
        Me.lblLabel.TabIndex = 2
        '
        'mskLabel
        '
        Me.mskLabel.Location = New System.Drawing.Point(108, 86)
        Me.mskLabel.MaxLength = 64
        Me.mskLabel.Size = New System.Drawing.Size(355, 23)
        Me.mskLabel.TabIndex = 3
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(296, 134)
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 4
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(383, 134)
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 5
        '
        'frmNewPrintingFormat
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(473, 173)
        Me.Controls.Add(Me.fraId)
        Me.Controls.Add(Me.lblLabel)
        Me.Controls.Add(Me.mskLabel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.fraId.ResumeLayout(False)
        Me.fraId.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class

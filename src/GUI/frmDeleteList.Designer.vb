<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDeleteList
    Inherits System.Windows.Forms.Form

    Public WithEvents lblUsedBy As System.Windows.Forms.Label
    Public WithEvents lst As System.Windows.Forms.ListBox
    Public WithEvents chkOption As System.Windows.Forms.CheckBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.lblUsedBy = New System.Windows.Forms.Label
        Me.lst = New System.Windows.Forms.ListBox
        Me.chkOption = New System.Windows.Forms.CheckBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblUsedBy
        '
        Me.lblUsedBy.Location = New System.Drawing.Point(12, 9)
        Me.lblUsedBy.Name = "lblUsedBy"
        Me.lblUsedBy.Size = New System.Drawing.Size(400, 20)
        Me.lblUsedBy.TabIndex = 0
        '
        'lst
        '
        Me.lst.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lst.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lst.IntegralHeight = False
        Me.lst.Location = New System.Drawing.Point(12, 32)
        Me.lst.Name = "lst"
        Me.lst.Size = New System.Drawing.Size(400, 180)
        Me.lst.TabIndex = 1
        '
        'chkOption
        '
        Me.chkOption.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkOption.Location = New System.Drawing.Point(12, 220)
        Me.chkOption.Name = "chkOption"
        Me.chkOption.Size = New System.Drawing.Size(400, 22)
        Me.chkOption.TabIndex = 2
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(256, 250)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 26)
        Me.cmdOK.TabIndex = 3
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(337, 250)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 26)
        Me.cmdCancel.TabIndex = 4
        '
        'frmDeleteList
        '
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(424, 288)
        Me.Controls.Add(Me.lblUsedBy)
        Me.Controls.Add(Me.lst)
        Me.Controls.Add(Me.chkOption)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimizeBox = False
        Me.Name = "frmDeleteList"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
    End Sub
End Class

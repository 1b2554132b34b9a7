<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmFileExp
#Region "Windows Form Designer generated code "
  Public Sub New()
    MyBase.New()
    InitializeComponent()
  End Sub

  Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
    If Disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(Disposing)
  End Sub

  Private components As System.ComponentModel.IContainer

 	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFileExp))
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.cmdSaveAs = New System.Windows.Forms.Button
    Me.cmdPrint = New System.Windows.Forms.Button
    Me.cmdOK = New System.Windows.Forms.Button
    Me.txtFileExp = New System.Windows.Forms.TextBox
    Me.SuspendLayout()
    '
    'cmdSaveAs
    '
    Me.cmdSaveAs.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
    Me.cmdSaveAs.BackColor = System.Drawing.SystemColors.Control
    Me.cmdSaveAs.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdSaveAs.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdSaveAs.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdSaveAs.Location = New System.Drawing.Point(491, 407)
    Me.cmdSaveAs.Name = "cmdSaveAs"
    Me.cmdSaveAs.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdSaveAs.Size = New System.Drawing.Size(143, 27)
    Me.cmdSaveAs.TabIndex = 3
    Me.cmdSaveAs.Text = "cmdSaveAs"
    Me.cmdSaveAs.UseVisualStyleBackColor = True
    '
    'cmdPrint
    '
    Me.cmdPrint.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
    Me.cmdPrint.BackColor = System.Drawing.SystemColors.Control
    Me.cmdPrint.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdPrint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdPrint.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdPrint.Location = New System.Drawing.Point(384, 407)
    Me.cmdPrint.Name = "cmdPrint"
    Me.cmdPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdPrint.Size = New System.Drawing.Size(101, 27)
    Me.cmdPrint.TabIndex = 2
    Me.cmdPrint.Text = "cmdPrint"
    Me.cmdPrint.UseVisualStyleBackColor = True
    '
    'cmdOK
    '
    Me.cmdOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
    Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
    Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdOK.Location = New System.Drawing.Point(640, 407)
    Me.cmdOK.Name = "cmdOK"
    Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdOK.Size = New System.Drawing.Size(101, 27)
    Me.cmdOK.TabIndex = 0
    Me.cmdOK.Text = "cmdOK"
    Me.cmdOK.UseVisualStyleBackColor = True
    '
    'txtFileExp
    '
    Me.txtFileExp.AcceptsReturn = True
    Me.txtFileExp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtFileExp.BackColor = System.Drawing.SystemColors.Window
    Me.txtFileExp.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtFileExp.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtFileExp.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtFileExp.Location = New System.Drawing.Point(6, 7)
    Me.txtFileExp.MaxLength = 0
    Me.txtFileExp.Multiline = True
    Me.txtFileExp.Name = "txtFileExp"
    Me.txtFileExp.ReadOnly = True
    Me.txtFileExp.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtFileExp.ScrollBars = System.Windows.Forms.ScrollBars.Both
    Me.txtFileExp.Size = New System.Drawing.Size(735, 387)
    Me.txtFileExp.TabIndex = 1
    Me.txtFileExp.TabStop = False
    Me.txtFileExp.WordWrap = False
    '
    'frmFileExp
    '
    Me.AcceptButton = Me.cmdOK
    Me.BackColor = System.Drawing.SystemColors.Control
    Me.CancelButton = Me.cmdOK
    Me.ClientSize = New System.Drawing.Size(748, 449)
    Me.Controls.Add(Me.cmdSaveAs)
    Me.Controls.Add(Me.cmdPrint)
    Me.Controls.Add(Me.cmdOK)
    Me.Controls.Add(Me.txtFileExp)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Location = New System.Drawing.Point(147, 83)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmFileExp"
    Me.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.ShowInTaskbar = False
    Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "frmFileExp"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
  Public WithEvents cmdSaveAs As System.Windows.Forms.Button
  Public WithEvents cmdPrint As System.Windows.Forms.Button
  Public WithEvents cmdOK As System.Windows.Forms.Button
  Public WithEvents txtFileExp As System.Windows.Forms.TextBox
#End Region 
End Class

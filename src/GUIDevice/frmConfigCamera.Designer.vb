<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigCamera
   Inherits System.Windows.Forms.Form

   'Form overrides dispose to clean up the component list.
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
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigCamera))
      Me.fraCapture = New System.Windows.Forms.Panel
      Me.picCapture = New System.Windows.Forms.PictureBox
      Me.cmdCancel = New System.Windows.Forms.Button
      Me.cmdOk = New System.Windows.Forms.Button
      Me.cboDriver = New System.Windows.Forms.ComboBox
      Me.cmdFormat = New System.Windows.Forms.Button
      Me.cmdSource = New System.Windows.Forms.Button
      Me.fraCapture.SuspendLayout()
      CType(Me.picCapture, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'fraCapture
      '
      Me.fraCapture.BackColor = System.Drawing.SystemColors.Control
      Me.fraCapture.Controls.Add(Me.picCapture)
      Me.fraCapture.Cursor = System.Windows.Forms.Cursors.Default
      Me.fraCapture.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.fraCapture.ForeColor = System.Drawing.SystemColors.ControlText
      Me.fraCapture.Location = New System.Drawing.Point(20, 51)
      Me.fraCapture.Name = "fraCapture"
      Me.fraCapture.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.fraCapture.Size = New System.Drawing.Size(210, 240)
      Me.fraCapture.TabIndex = 2
      '
      'picCapture
      '
      Me.picCapture.Location = New System.Drawing.Point(-55, 0)
      Me.picCapture.Name = "picCapture"
      Me.picCapture.Size = New System.Drawing.Size(320, 240)
      Me.picCapture.TabIndex = 0
      Me.picCapture.TabStop = False
      '
      'cmdCancel
      '
      Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
      Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
      Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
      Me.cmdCancel.Location = New System.Drawing.Point(296, 330)
      Me.cmdCancel.Name = "cmdCancel"
      Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
      Me.cmdCancel.TabIndex = 4
      Me.cmdCancel.Text = "cmdCancel"
      Me.cmdCancel.UseVisualStyleBackColor = True
      '
      'cmdOk
      '
      Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
      Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
      Me.cmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
      Me.cmdOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
      Me.cmdOk.Location = New System.Drawing.Point(210, 330)
      Me.cmdOk.Name = "cmdOk"
      Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.cmdOk.Size = New System.Drawing.Size(80, 27)
      Me.cmdOk.TabIndex = 3
      Me.cmdOk.Text = "cmdOk"
      Me.cmdOk.UseVisualStyleBackColor = True
      '
      'cboDriver
      '
      Me.cboDriver.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
               Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.cboDriver.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.cboDriver.FormattingEnabled = True
      Me.cboDriver.Location = New System.Drawing.Point(20, 12)
      Me.cboDriver.Name = "cboDriver"
      Me.cboDriver.Size = New System.Drawing.Size(356, 24)
      Me.cboDriver.TabIndex = 5
      '
      'cmdFormat
      '
      Me.cmdFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.cmdFormat.Location = New System.Drawing.Point(296, 67)
      Me.cmdFormat.Name = "cmdFormat"
      Me.cmdFormat.Size = New System.Drawing.Size(80, 27)
      Me.cmdFormat.TabIndex = 6
      Me.cmdFormat.Text = "Format"
      Me.cmdFormat.UseVisualStyleBackColor = True
      '
      'cmdSource
      '
      Me.cmdSource.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.cmdSource.Location = New System.Drawing.Point(296, 100)
      Me.cmdSource.Name = "cmdSource"
      Me.cmdSource.Size = New System.Drawing.Size(80, 27)
      Me.cmdSource.TabIndex = 7
      Me.cmdSource.Text = "Source"
      Me.cmdSource.UseVisualStyleBackColor = True
      '
      'frmConfigCamera
      '
      Me.AcceptButton = Me.cmdOk
      Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.CancelButton = Me.cmdCancel
      Me.ClientSize = New System.Drawing.Size(390, 366)
      Me.Controls.Add(Me.cmdSource)
      Me.Controls.Add(Me.cmdFormat)
      Me.Controls.Add(Me.cboDriver)
      Me.Controls.Add(Me.cmdCancel)
      Me.Controls.Add(Me.cmdOk)
      Me.Controls.Add(Me.fraCapture)
      Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.MinimumSize = New System.Drawing.Size(398, 400)
      Me.Name = "frmConfigCamera"
      Me.ShowInTaskbar = False
      Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
      Me.Text = "frmConfigCamera"
      Me.fraCapture.ResumeLayout(False)
      CType(Me.picCapture, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)

   End Sub
   Public WithEvents fraCapture As System.Windows.Forms.Panel
   Public WithEvents cmdCancel As System.Windows.Forms.Button
   Public WithEvents cmdOk As System.Windows.Forms.Button
   Friend WithEvents cboDriver As System.Windows.Forms.ComboBox
   Friend WithEvents cmdFormat As System.Windows.Forms.Button
   Friend WithEvents cmdSource As System.Windows.Forms.Button
   Friend WithEvents picCapture As System.Windows.Forms.PictureBox
End Class

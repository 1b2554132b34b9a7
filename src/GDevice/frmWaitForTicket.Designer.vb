<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWaitForTicket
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
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.panelBottom = New System.Windows.Forms.Panel()
        Me.panelValidationButtons = New System.Windows.Forms.FlowLayoutPanel()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.panelHeader = New System.Windows.Forms.Panel()
        Me.labelHeader = New System.Windows.Forms.Label()
        Me.panelYellow = New System.Windows.Forms.Panel()
        Me.labelMessage = New System.Windows.Forms.Label()
        Me.StylishProgressBar1 = New SelraLia.StylishProgressBar()
        Me.panelBottom.SuspendLayout()
        Me.panelValidationButtons.SuspendLayout()
        Me.panelHeader.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelBottom
        '
        Me.panelBottom.BackColor = System.Drawing.Color.Transparent
        Me.panelBottom.Controls.Add(Me.panelValidationButtons)
        Me.panelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelBottom.Location = New System.Drawing.Point(0, 160)
        Me.panelBottom.Name = "panelBottom"
        Me.panelBottom.Size = New System.Drawing.Size(769, 48)
        Me.panelBottom.TabIndex = 5
        '
        'panelValidationButtons
        '
        Me.panelValidationButtons.AutoSize = True
        Me.panelValidationButtons.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.panelValidationButtons.BackColor = System.Drawing.Color.Transparent
        Me.panelValidationButtons.Controls.Add(Me.buttonCancel)
        Me.panelValidationButtons.Dock = System.Windows.Forms.DockStyle.Right
        Me.panelValidationButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.panelValidationButtons.Location = New System.Drawing.Point(684, 0)
        Me.panelValidationButtons.Name = "panelValidationButtons"
        Me.panelValidationButtons.Padding = New System.Windows.Forms.Padding(0, 10, 4, 0)
        Me.panelValidationButtons.Size = New System.Drawing.Size(85, 48)
        Me.panelValidationButtons.TabIndex = 0
        Me.panelValidationButtons.WrapContents = False
        '
        'buttonCancel
        '
        Me.buttonCancel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.buttonCancel.BackColor = System.Drawing.Color.Transparent
        Me.buttonCancel.CausesValidation = False
        Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.buttonCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.buttonCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.buttonCancel.Location = New System.Drawing.Point(3, 13)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(75, 23)
        Me.buttonCancel.TabIndex = 1
        Me.buttonCancel.Text = "&Cancel"
        Me.buttonCancel.UseVisualStyleBackColor = False
        '
        'panelHeader
        '
        Me.panelHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(113, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.panelHeader.Controls.Add(Me.labelHeader)
        Me.panelHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelHeader.Location = New System.Drawing.Point(0, 0)
        Me.panelHeader.Margin = New System.Windows.Forms.Padding(5, 0, 3, 0)
        Me.panelHeader.Name = "panelHeader"
        Me.panelHeader.Size = New System.Drawing.Size(769, 49)
        Me.panelHeader.TabIndex = 3
        '
        'labelHeader
        '
        Me.labelHeader.BackColor = System.Drawing.Color.Transparent
        Me.labelHeader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.labelHeader.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.labelHeader.ForeColor = System.Drawing.Color.White
        Me.labelHeader.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.labelHeader.Location = New System.Drawing.Point(0, 0)
        Me.labelHeader.Margin = New System.Windows.Forms.Padding(5, 0, 3, 0)
        Me.labelHeader.Name = "labelHeader"
        Me.labelHeader.Padding = New System.Windows.Forms.Padding(2, 0, 0, 2)
        Me.labelHeader.Size = New System.Drawing.Size(769, 49)
        Me.labelHeader.TabIndex = 0
        Me.labelHeader.Text = "Header text"
        Me.labelHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panelYellow
        '
        Me.panelYellow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelYellow.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(49, Byte), Integer))
        Me.panelYellow.Location = New System.Drawing.Point(0, 49)
        Me.panelYellow.Name = "panelYellow"
        Me.panelYellow.Size = New System.Drawing.Size(769, 10)
        Me.panelYellow.TabIndex = 9
        '
        'labelMessage
        '
        Me.labelMessage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labelMessage.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelMessage.Location = New System.Drawing.Point(9, 109)
        Me.labelMessage.Name = "labelMessage"
        Me.labelMessage.Size = New System.Drawing.Size(745, 48)
        Me.labelMessage.TabIndex = 8
        Me.labelMessage.Text = "labelMessage"
        Me.labelMessage.UseMnemonic = False
        '
        'StylishProgressBar1
        '
        Me.StylishProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StylishProgressBar1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.StylishProgressBar1.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.StylishProgressBar1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StylishProgressBar1.Location = New System.Drawing.Point(12, 69)
        Me.StylishProgressBar1.Name = "StylishProgressBar1"
        Me.StylishProgressBar1.Size = New System.Drawing.Size(742, 25)
        Me.StylishProgressBar1.TabIndex = 7
        '
        'frmWaitForTicket
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(769, 208)
        Me.ControlBox = False
        Me.Controls.Add(Me.panelYellow)
        Me.Controls.Add(Me.labelMessage)
        Me.Controls.Add(Me.StylishProgressBar1)
        Me.Controls.Add(Me.panelBottom)
        Me.Controls.Add(Me.panelHeader)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "frmWaitForTicket"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TORVOZO Flexible.Cash"
        Me.TopMost = True
        Me.panelBottom.ResumeLayout(False)
        Me.panelBottom.PerformLayout()
        Me.panelValidationButtons.ResumeLayout(False)
        Me.panelHeader.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Protected WithEvents panelBottom As System.Windows.Forms.Panel
    Protected WithEvents panelValidationButtons As System.Windows.Forms.FlowLayoutPanel
    Protected WithEvents buttonCancel As System.Windows.Forms.Button
    Protected WithEvents panelHeader As System.Windows.Forms.Panel
    Protected WithEvents labelHeader As System.Windows.Forms.Label
    Friend WithEvents panelYellow As System.Windows.Forms.Panel
    Friend WithEvents labelMessage As System.Windows.Forms.Label
    Friend WithEvents StylishProgressBar1 As SelraLia.StylishProgressBar
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PropertySheetActionPad
    Inherits TorvoZo.Windows.Forms.PropertySheetControl

    'Control overrides dispose to clean up the component list.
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
        Me.TextBox_code = New System.Windows.Forms.TextBox
        Me.TextBox_label = New System.Windows.Forms.TextBox
        Me.Designer = New TorvoZo.Design.ActionPadPanelDesigner.ActionPadPanelDesignerCtrl
        Me.MassLabel_code = New TorvoZo.Windows.Forms.MassEditionLabel
        Me.MassLabel_label = New TorvoZo.Windows.Forms.MassEditionLabel
        Me.MassLabel_touch = New TorvoZo.Windows.Forms.MassEditionLabel
        Me.MandatoryPanel1 = New TorvoZo.Windows.Forms.MandatoryPanel
        Me.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.panelUserControl.SuspendLayout()
        Me.MandatoryPanel1.SuspendLayout()
        Me.TableLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelUserControl
        '
        Me.panelUserControl.Controls.Add(Me.TableLayoutPanel)
        Me.panelUserControl.Location = New System.Drawing.Point(0, 34)
        Me.panelUserControl.Size = New System.Drawing.Size(512, 350)
        Me.panelUserControl.TabIndex = 0
        '
        'TextBox_code
        '
        Me.TextBox_code.Location = New System.Drawing.Point(2, 2)
        Me.TextBox_code.Margin = New System.Windows.Forms.Padding(0)
        Me.TextBox_code.MaxLength = 32
        Me.TextBox_code.Name = "TextBox_code"
        Me.TextBox_code.Size = New System.Drawing.Size(382, 21)
        Me.TextBox_code.TabIndex = 0
        '
        'TextBox_label
        '
        Me.TextBox_label.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_label.Location = New System.Drawing.Point(123, 42)
        Me.TextBox_label.MaxLength = 128
        Me.TextBox_label.Name = "TextBox_label"
        Me.TextBox_label.Size = New System.Drawing.Size(386, 21)
        Me.TextBox_label.TabIndex = 3
        '
        'Designer
        '
        Me.TableLayoutPanel.SetColumnSpan(Me.Designer, 2)
        Me.Designer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Designer.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Designer.Location = New System.Drawing.Point(3, 93)
        Me.Designer.Name = "Designer"
        Me.Designer.Size = New System.Drawing.Size(506, 254)
        Me.Designer.TabIndex = 0
        '
        'MassLabel_code
        '
        Me.MassLabel_code.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.MassLabel_code.AutoSize = True
        Me.MassLabel_code.Location = New System.Drawing.Point(3, 11)
        Me.MassLabel_code.Name = "MassLabel_code"
        Me.MassLabel_code.Size = New System.Drawing.Size(43, 13)
        Me.MassLabel_code.TabIndex = 0
        Me.MassLabel_code.Text = "_code :"
        Me.MassLabel_code.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MassLabel_label
        '
        Me.MassLabel_label.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.MassLabel_label.AutoSize = True
        Me.MassLabel_label.Location = New System.Drawing.Point(3, 46)
        Me.MassLabel_label.Name = "MassLabel_label"
        Me.MassLabel_label.Size = New System.Drawing.Size(42, 13)
        Me.MassLabel_label.TabIndex = 2
        Me.MassLabel_label.Text = "_label :"
        Me.MassLabel_label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MassLabel_touch
        '
        Me.MassLabel_touch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MassLabel_touch.AutoSize = True
        Me.MassLabel_touch.Location = New System.Drawing.Point(3, 77)
        Me.MassLabel_touch.Name = "MassLabel_touch"
        Me.MassLabel_touch.Size = New System.Drawing.Size(87, 13)
        Me.MassLabel_touch.TabIndex = 4
        Me.MassLabel_touch.Text = "_touch buttons :"
        Me.MassLabel_touch.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MandatoryPanel1
        '
        Me.MandatoryPanel1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.MandatoryPanel1.AutoSize = True
        Me.MandatoryPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.MandatoryPanel1.Controls.Add(Me.TextBox_code)
        Me.MandatoryPanel1.Location = New System.Drawing.Point(123, 5)
        Me.MandatoryPanel1.Name = "MandatoryPanel1"
        Me.MandatoryPanel1.Padding = New System.Windows.Forms.Padding(2)
        Me.MandatoryPanel1.Size = New System.Drawing.Size(386, 25)
        Me.MandatoryPanel1.TabIndex = 1
        '
        'TableLayoutPanel
        '
        Me.TableLayoutPanel.ColumnCount = 2
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel.Controls.Add(Me.MandatoryPanel1, 1, 0)
        Me.TableLayoutPanel.Controls.Add(Me.Designer, 0, 3)
        Me.TableLayoutPanel.Controls.Add(Me.MassLabel_touch, 0, 2)
        Me.TableLayoutPanel.Controls.Add(Me.MassLabel_code, 0, 0)
        Me.TableLayoutPanel.Controls.Add(Me.MassLabel_label, 0, 1)
        Me.TableLayoutPanel.Controls.Add(Me.TextBox_label, 1, 1)
        Me.TableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel.Name = "TableLayoutPanel"
        Me.TableLayoutPanel.RowCount = 4
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel.Size = New System.Drawing.Size(512, 350)
        Me.TableLayoutPanel.TabIndex = 5
        '
        'PropertySheetActionPad
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Name = "PropertySheetActionPad"
        Me.NextEnabled = True
        Me.PreviousEnabled = True
        Me.panelUserControl.ResumeLayout(False)
        Me.MandatoryPanel1.ResumeLayout(False)
        Me.MandatoryPanel1.PerformLayout()
        Me.TableLayoutPanel.ResumeLayout(False)
        Me.TableLayoutPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MassLabel_code As TorvoZo.Windows.Forms.MassEditionLabel
    Private WithEvents MassLabel_label As TorvoZo.Windows.Forms.MassEditionLabel
    Private WithEvents MassLabel_touch As TorvoZo.Windows.Forms.MassEditionLabel
    Private WithEvents TextBox_code As System.Windows.Forms.TextBox
    Private WithEvents MandatoryPanel1 As TorvoZo.Windows.Forms.MandatoryPanel
    Private WithEvents TextBox_label As System.Windows.Forms.TextBox
    Private WithEvents Designer As TorvoZo.Design.ActionPadPanelDesigner.ActionPadPanelDesignerCtrl
    Private WithEvents TableLayoutPanel As System.Windows.Forms.TableLayoutPanel
End Class

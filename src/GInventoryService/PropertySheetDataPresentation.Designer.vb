<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PropertySheetDataPresentation
    Inherits TorvoZo.Windows.Forms.PropertySheetControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
        RemoveHandler oneToOneSortOrder.BrowseButtonClicked, AddressOf oneToOneSortOrder_BrowseButtonClicked
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MassLabel_representation = New TorvoZo.Windows.Forms.MassEditionLabel
        Me.MassLabel_sortOrder = New TorvoZo.Windows.Forms.MassEditionLabel
        Me.oneToOneRepresentation = New TorvoZo.Windows.Forms.OneToOneRelation
        Me.oneToOneSortOrder = New TorvoZo.Windows.Forms.OneToOneRelation
        Me.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.panelUserControl.SuspendLayout()
        Me.TableLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelUserControl
        '
        Me.panelUserControl.Controls.Add(Me.TableLayoutPanel)
        Me.panelUserControl.Location = New System.Drawing.Point(0, 26)
        Me.panelUserControl.Size = New System.Drawing.Size(512, 358)
        '
        'MassLabel_representation
        '
        Me.MassLabel_representation.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.MassLabel_representation.AutoSize = True
        Me.MassLabel_representation.Location = New System.Drawing.Point(3, 11)
        Me.MassLabel_representation.Name = "MassLabel_representation"
        Me.MassLabel_representation.Size = New System.Drawing.Size(88, 13)
        Me.MassLabel_representation.TabIndex = 0
        Me.MassLabel_representation.Text = "_representation:"
        Me.MassLabel_representation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MassLabel_sortOrder
        '
        Me.MassLabel_sortOrder.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.MassLabel_sortOrder.AutoSize = True
        Me.MassLabel_sortOrder.Location = New System.Drawing.Point(3, 46)
        Me.MassLabel_sortOrder.Name = "MassLabel_sortOrder"
        Me.MassLabel_sortOrder.Size = New System.Drawing.Size(67, 13)
        Me.MassLabel_sortOrder.TabIndex = 2
        Me.MassLabel_sortOrder.Text = "_sortOrder :"
        Me.MassLabel_sortOrder.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'oneToOneRepresentation
        '
        Me.oneToOneRepresentation.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.oneToOneRepresentation.ButtonBrowseVisible = False
        Me.oneToOneRepresentation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.oneToOneRepresentation.Location = New System.Drawing.Point(123, 7)
        Me.oneToOneRepresentation.Name = "oneToOneRepresentation"
        Me.oneToOneRepresentation.SelectedObject = Nothing
        Me.oneToOneRepresentation.Size = New System.Drawing.Size(386, 21)
        Me.oneToOneRepresentation.TabIndex = 1
        Me.oneToOneRepresentation.WithNullObject = False
        '
        'oneToOneSortOrder
        '
        Me.oneToOneSortOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.oneToOneSortOrder.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.oneToOneSortOrder.Location = New System.Drawing.Point(123, 42)
        Me.oneToOneSortOrder.Name = "oneToOneSortOrder"
        Me.oneToOneSortOrder.SelectedObject = Nothing
        Me.oneToOneSortOrder.Size = New System.Drawing.Size(386, 21)
        Me.oneToOneSortOrder.TabIndex = 3
        Me.oneToOneSortOrder.WithNullObject = False
        '
        'TableLayoutPanel
        '
        Me.TableLayoutPanel.ColumnCount = 2
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel.Controls.Add(Me.MassLabel_representation, 0, 0)
        Me.TableLayoutPanel.Controls.Add(Me.MassLabel_sortOrder, 0, 1)
        Me.TableLayoutPanel.Controls.Add(Me.oneToOneSortOrder, 1, 1)
        Me.TableLayoutPanel.Controls.Add(Me.oneToOneRepresentation, 1, 0)
        Me.TableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel.Name = "TableLayoutPanel"
        Me.TableLayoutPanel.RowCount = 3
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel.Size = New System.Drawing.Size(512, 358)
        Me.TableLayoutPanel.TabIndex = 0
        '
        'PropertySheetDataPresentation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Name = "PropertySheetDataPresentation"
        Me.panelUserControl.ResumeLayout(False)
        Me.TableLayoutPanel.ResumeLayout(False)
        Me.TableLayoutPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MassLabel_representation As TorvoZo.Windows.Forms.MassEditionLabel
    Private WithEvents MassLabel_sortOrder As TorvoZo.Windows.Forms.MassEditionLabel
    Private WithEvents oneToOneRepresentation As TorvoZo.Windows.Forms.OneToOneRelation
    Private WithEvents oneToOneSortOrder As TorvoZo.Windows.Forms.OneToOneRelation
    Friend WithEvents TableLayoutPanel As System.Windows.Forms.TableLayoutPanel

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GTouchButtonControl
    Inherits TorvoZo.Design.ActionPadPanelDesigner.ActionButtonConnectorPropertySheetCtrl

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

    Private WithEvents tabPageInternationalization As System.Windows.Forms.TabPage
    Private WithEvents tableLayoutPanelInternationalization As System.Windows.Forms.TableLayoutPanel
    Private WithEvents oneToNRelationLocalizedToolTip As OneToNRelationLocalizedText
    Private WithEvents labelLocalizedText As TorvoZo.Windows.Forms.MassEditionLabel
    Private WithEvents labelLocalizedToolTip As TorvoZo.Windows.Forms.MassEditionLabel
    Private WithEvents oneToNRelationLocalizedText As OneToNRelationLocalizedText

    Private WithEvents oneToNRelationActions As OneToNRelationAction
    Private WithEvents labelActions As TorvoZo.Windows.Forms.MassEditionLabel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tabPageInternationalization = New System.Windows.Forms.TabPage()
        Me.tableLayoutPanelInternationalization = New System.Windows.Forms.TableLayoutPanel()
        Me.oneToNRelationLocalizedToolTip = New GInventoryService.OneToNRelationLocalizedText()
        Me.labelLocalizedText = New TorvoZo.Windows.Forms.MassEditionLabel()
        Me.labelLocalizedToolTip = New TorvoZo.Windows.Forms.MassEditionLabel()
        Me.oneToNRelationLocalizedText = New GInventoryService.OneToNRelationLocalizedText()
        Me.oneToNRelationActions = New GInventoryService.OneToNRelationAction()
        Me.labelActions = New TorvoZo.Windows.Forms.MassEditionLabel()
        Me.tabControl.SuspendLayout()
        Me.tabPageAction.SuspendLayout()
        Me.panelUserControl.SuspendLayout()
        Me.tabPageInternationalization.SuspendLayout()
        Me.tableLayoutPanelInternationalization.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabControl
        '
        Me.tabControl.Controls.Add(Me.tabPageInternationalization)
        Me.tabControl.Padding = New System.Drawing.Point(20, 8)
        Me.tabControl.Size = New System.Drawing.Size(488, 458)
        Me.tabControl.Controls.SetChildIndex(Me.tabPageInternationalization, 0)
        Me.tabControl.Controls.SetChildIndex(Me.tabPageAction, 0)
        '
        'tabPageAction
        '
        Me.tabPageAction.BackColor = System.Drawing.SystemColors.Control
        Me.tabPageAction.Controls.Add(Me.oneToNRelationActions)
        Me.tabPageAction.Controls.Add(Me.labelActions)
        Me.tabPageAction.Location = New System.Drawing.Point(4, 32)
        Me.tabPageAction.Size = New System.Drawing.Size(480, 408)
        '
        'panelUserControl
        '
        Me.panelUserControl.Location = New System.Drawing.Point(0, 34)
        Me.panelUserControl.Size = New System.Drawing.Size(488, 458)
        '
        'tabPageInternationalization
        '
        Me.tabPageInternationalization.BackColor = System.Drawing.SystemColors.Control
        Me.tabPageInternationalization.Controls.Add(Me.tableLayoutPanelInternationalization)
        Me.tabPageInternationalization.Location = New System.Drawing.Point(4, 32)
        Me.tabPageInternationalization.Name = "tabPageInternationalization"
        Me.tabPageInternationalization.Size = New System.Drawing.Size(480, 408)
        Me.tabPageInternationalization.TabIndex = 3
        Me.tabPageInternationalization.Text = "Internationalization"
        '
        'tableLayoutPanelInternationalization
        '
        Me.tableLayoutPanelInternationalization.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tableLayoutPanelInternationalization.ColumnCount = 1
        Me.tableLayoutPanelInternationalization.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutPanelInternationalization.Controls.Add(Me.oneToNRelationLocalizedToolTip, 0, 4)
        Me.tableLayoutPanelInternationalization.Controls.Add(Me.labelLocalizedText, 0, 0)
        Me.tableLayoutPanelInternationalization.Controls.Add(Me.labelLocalizedToolTip, 0, 3)
        Me.tableLayoutPanelInternationalization.Controls.Add(Me.oneToNRelationLocalizedText, 0, 1)
        Me.tableLayoutPanelInternationalization.Location = New System.Drawing.Point(3, 12)
        Me.tableLayoutPanelInternationalization.Name = "tableLayoutPanelInternationalization"
        Me.tableLayoutPanelInternationalization.RowCount = 5
        Me.tableLayoutPanelInternationalization.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanelInternationalization.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayoutPanelInternationalization.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 12.0!))
        Me.tableLayoutPanelInternationalization.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanelInternationalization.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayoutPanelInternationalization.Size = New System.Drawing.Size(474, 393)
        Me.tableLayoutPanelInternationalization.TabIndex = 10
        '
        'oneToNRelationLocalizedToolTip
        '
        Me.oneToNRelationLocalizedToolTip.Customization = TorvoZo.Windows.Forms.OneToNRelationCustomization.DefaultCustomization
        Me.oneToNRelationLocalizedToolTip.Dock = System.Windows.Forms.DockStyle.Fill
        Me.oneToNRelationLocalizedToolTip.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.oneToNRelationLocalizedToolTip.Location = New System.Drawing.Point(3, 218)
        Me.oneToNRelationLocalizedToolTip.Name = "oneToNRelationLocalizedToolTip"
        Me.oneToNRelationLocalizedToolTip.SelectedObjects = New Object(-1) {}
        Me.oneToNRelationLocalizedToolTip.Size = New System.Drawing.Size(468, 172)
        Me.oneToNRelationLocalizedToolTip.TabIndex = 12
        '
        'labelLocalizedText
        '
        Me.labelLocalizedText.AutoSize = True
        Me.labelLocalizedText.Location = New System.Drawing.Point(3, 0)
        Me.labelLocalizedText.MassEditionAllowed = False
        Me.labelLocalizedText.Name = "labelLocalizedText"
        Me.labelLocalizedText.Size = New System.Drawing.Size(79, 13)
        Me.labelLocalizedText.TabIndex = 5
        Me.labelLocalizedText.Text = "Localized Text:"
        Me.labelLocalizedText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labelLocalizedToolTip
        '
        Me.labelLocalizedToolTip.AutoSize = True
        Me.labelLocalizedToolTip.Dock = System.Windows.Forms.DockStyle.Fill
        Me.labelLocalizedToolTip.Location = New System.Drawing.Point(3, 202)
        Me.labelLocalizedToolTip.MassEditionAllowed = False
        Me.labelLocalizedToolTip.Name = "labelLocalizedToolTip"
        Me.labelLocalizedToolTip.Size = New System.Drawing.Size(468, 13)
        Me.labelLocalizedToolTip.TabIndex = 5
        Me.labelLocalizedToolTip.Text = "Localized Tool Tip Text:"
        Me.labelLocalizedToolTip.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'oneToNRelationLocalizedText
        '
        Me.oneToNRelationLocalizedText.Customization = TorvoZo.Windows.Forms.OneToNRelationCustomization.DefaultCustomization
        Me.oneToNRelationLocalizedText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.oneToNRelationLocalizedText.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.oneToNRelationLocalizedText.Location = New System.Drawing.Point(3, 16)
        Me.oneToNRelationLocalizedText.Name = "oneToNRelationLocalizedText"
        Me.oneToNRelationLocalizedText.SelectedObjects = New Object(-1) {}
        Me.oneToNRelationLocalizedText.Size = New System.Drawing.Size(468, 171)
        Me.oneToNRelationLocalizedText.TabIndex = 11
        '
        'oneToNRelationActions
        '
        Me.oneToNRelationActions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.oneToNRelationActions.Customization = TorvoZo.Windows.Forms.OneToNRelationCustomization.UseSortedListView
        Me.oneToNRelationActions.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.oneToNRelationActions.Location = New System.Drawing.Point(6, 28)
        Me.oneToNRelationActions.Name = "oneToNRelationActions"
        Me.oneToNRelationActions.SelectedObjects = New Object(-1) {}
        Me.oneToNRelationActions.Size = New System.Drawing.Size(468, 386)
        Me.oneToNRelationActions.TabIndex = 10
        '
        'labelActions
        '
        Me.labelActions.AutoSize = True
        Me.labelActions.Location = New System.Drawing.Point(6, 12)
        Me.labelActions.MassEditionAllowed = False
        Me.labelActions.Name = "labelActions"
        Me.labelActions.Size = New System.Drawing.Size(46, 13)
        Me.labelActions.TabIndex = 9
        Me.labelActions.Text = "Actions:"
        Me.labelActions.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GTouchButtonControl
        '
        Me.Name = "GTouchButtonControl"
        Me.NextEnabled = True
        Me.PreviousEnabled = True
        Me.Size = New System.Drawing.Size(488, 492)
        Me.tabControl.ResumeLayout(False)
        Me.tabPageAction.ResumeLayout(False)
        Me.tabPageAction.PerformLayout()
        Me.panelUserControl.ResumeLayout(False)
        Me.tabPageInternationalization.ResumeLayout(False)
        Me.tableLayoutPanelInternationalization.ResumeLayout(False)
        Me.tableLayoutPanelInternationalization.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class

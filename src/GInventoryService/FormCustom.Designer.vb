<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCustom
    Inherits TorvoZo.Windows.Forms.SecondaryWindowForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
        If _imageAdd IsNot Nothing Then _imageAdd.Dispose()
        If _imageDelete IsNot Nothing Then _imageDelete.Dispose()
        If _imageDown IsNot Nothing Then _imageDown.Dispose()
        If _imageFirst IsNot Nothing Then _imageFirst.Dispose()
        If _imageLast IsNot Nothing Then _imageLast.Dispose()
        If _imageUp IsNot Nothing Then _imageUp.Dispose()
        If _dataTableToSelect IsNot Nothing Then _dataTableToSelect.Dispose()
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCustom))
        Me.tableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.listBox = New System.Windows.Forms.ListBox
        Me.GridToSelect = New TorvoZo.Windows.Forms.Grid
        Me.GridViewToSelect = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.buttonDown = New System.Windows.Forms.Button
        Me.buttonUp = New System.Windows.Forms.Button
        Me.buttonFirst = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.buttonLast = New System.Windows.Forms.Button
        Me.imageListSortOrder = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.pictureBoxObjectImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelHeader.SuspendLayout()
        Me.panelMain.SuspendLayout()
        Me.panelUserControl.SuspendLayout()
        Me.tableLayoutPanel.SuspendLayout()
        CType(Me.GridToSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewToSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'labelGlossaryDefinition
        '
        Me.labelGlossaryDefinition.Size = New System.Drawing.Size(117, 52)
        '
        'panelUserControl
        '
        Me.panelUserControl.Controls.Add(Me.tableLayoutPanel)
        '
        'tableLayoutPanel
        '
        Me.tableLayoutPanel.ColumnCount = 4
        Me.tableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.tableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.tableLayoutPanel.Controls.Add(Me.listBox, 2, 0)
        Me.tableLayoutPanel.Controls.Add(Me.GridToSelect, 0, 0)
        Me.tableLayoutPanel.Controls.Add(Me.buttonLast, 3, 4)
        Me.tableLayoutPanel.Controls.Add(Me.buttonDown, 3, 3)
        Me.tableLayoutPanel.Controls.Add(Me.buttonUp, 3, 2)
        Me.tableLayoutPanel.Controls.Add(Me.buttonFirst, 3, 1)
        Me.tableLayoutPanel.Controls.Add(Me.cmdAdd, 1, 2)
        Me.tableLayoutPanel.Controls.Add(Me.cmdDelete, 1, 3)
        Me.tableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.tableLayoutPanel.Name = "tableLayoutPanel"
        Me.tableLayoutPanel.RowCount = 6
        Me.tableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.tableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.tableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.tableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.tableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayoutPanel.Size = New System.Drawing.Size(592, 280)
        Me.tableLayoutPanel.TabIndex = 0
        '
        'listBox
        '
        Me.listBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.listBox.FormattingEnabled = True
        Me.listBox.IntegralHeight = False
        Me.listBox.Location = New System.Drawing.Point(299, 3)
        Me.listBox.Name = "listBox"
        Me.tableLayoutPanel.SetRowSpan(Me.listBox, 6)
        Me.listBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.listBox.Size = New System.Drawing.Size(245, 274)
        Me.listBox.TabIndex = 2
        '
        'GridToSelect
        '
        Me.GridToSelect.DefaultImageAlignment = TorvoZo.Windows.Forms.Grid.ImageAlignment.LeftVertCenter
        Me.GridToSelect.Dock = System.Windows.Forms.DockStyle.Fill
        '
        '
        '
        Me.GridToSelect.EmbeddedNavigator.Name = ""
        Me.GridToSelect.Location = New System.Drawing.Point(3, 3)
        Me.GridToSelect.MainView = Me.GridViewToSelect
        Me.GridToSelect.Name = "GridToSelect"
        Me.tableLayoutPanel.SetRowSpan(Me.GridToSelect, 6)
        Me.GridToSelect.Size = New System.Drawing.Size(245, 274)
        Me.GridToSelect.TabIndex = 3
        Me.GridToSelect.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewToSelect})
        '
        'GridViewToSelect
        '
        Me.GridViewToSelect.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.GridViewToSelect.GridControl = Me.GridToSelect
        Me.GridViewToSelect.Name = "GridViewToSelect"
        Me.GridViewToSelect.OptionsBehavior.Editable = False
        Me.GridViewToSelect.OptionsCustomization.AllowColumnMoving = False
        Me.GridViewToSelect.OptionsCustomization.AllowFilter = False
        Me.GridViewToSelect.OptionsPrint.UsePrintStyles = True
        Me.GridViewToSelect.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.GridViewToSelect.OptionsSelection.EnableAppearanceHideSelection = False
        Me.GridViewToSelect.OptionsSelection.MultiSelect = True
        Me.GridViewToSelect.OptionsSelection.UseIndicatorForSelection = False
        Me.GridViewToSelect.OptionsView.RowAutoHeight = True
        Me.GridViewToSelect.OptionsView.ShowAutoFilterRow = True
        Me.GridViewToSelect.OptionsView.ShowDetailButtons = False
        Me.GridViewToSelect.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.GridViewToSelect.OptionsView.ShowGroupPanel = False
        Me.GridViewToSelect.OptionsView.ShowIndicator = False
        Me.GridViewToSelect.PaintStyleName = "WindowsXP"
        '
        'buttonDown
        '
        Me.buttonDown.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.buttonDown.Location = New System.Drawing.Point(550, 143)
        Me.buttonDown.Name = "buttonDown"
        Me.buttonDown.Size = New System.Drawing.Size(38, 38)
        Me.buttonDown.TabIndex = 1
        Me.buttonDown.UseVisualStyleBackColor = True
        '
        'buttonUp
        '
        Me.buttonUp.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.buttonUp.Location = New System.Drawing.Point(550, 99)
        Me.buttonUp.Name = "buttonUp"
        Me.buttonUp.Size = New System.Drawing.Size(38, 38)
        Me.buttonUp.TabIndex = 0
        Me.buttonUp.UseVisualStyleBackColor = True
        '
        'buttonFirst
        '
        Me.buttonFirst.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.buttonFirst.Location = New System.Drawing.Point(550, 54)
        Me.buttonFirst.Name = "buttonFirst"
        Me.buttonFirst.Size = New System.Drawing.Size(38, 38)
        Me.buttonFirst.TabIndex = 6
        Me.buttonFirst.UseVisualStyleBackColor = True
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.Enabled = False
        Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(254, 99)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(38, 38)
        Me.cmdAdd.TabIndex = 4
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Enabled = False
        Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(254, 143)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(38, 38)
        Me.cmdDelete.TabIndex = 5
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'buttonLast
        '
        Me.buttonLast.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.buttonLast.Location = New System.Drawing.Point(550, 188)
        Me.buttonLast.Name = "buttonLast"
        Me.buttonLast.Size = New System.Drawing.Size(38, 38)
        Me.buttonLast.TabIndex = 7
        Me.buttonLast.UseVisualStyleBackColor = True
        '
        'imageListSortOrder
        '
        Me.imageListSortOrder.ImageStream = CType(resources.GetObject("imageListSortOrder.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageListSortOrder.TransparentColor = System.Drawing.Color.Transparent
        Me.imageListSortOrder.Images.SetKeyName(0, "")
        Me.imageListSortOrder.Images.SetKeyName(1, "")
        '
        'FormCustom
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(592, 366)
        Me.Name = "FormCustom"
        CType(Me.pictureBoxObjectImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelHeader.ResumeLayout(False)
        Me.panelHeader.PerformLayout()
        Me.panelMain.ResumeLayout(False)
        Me.panelUserControl.ResumeLayout(False)
        Me.tableLayoutPanel.ResumeLayout(False)
        CType(Me.GridToSelect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewToSelect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents buttonUp As System.Windows.Forms.Button
    Friend WithEvents buttonDown As System.Windows.Forms.Button
    Friend WithEvents listBox As System.Windows.Forms.ListBox
    Friend WithEvents GridToSelect As TorvoZo.Windows.Forms.Grid
    Private WithEvents GridViewToSelect As DevExpress.XtraGrid.Views.Grid.GridView
    Public WithEvents cmdDelete As System.Windows.Forms.Button
    Public WithEvents cmdAdd As System.Windows.Forms.Button

    Private WithEvents imageListSortOrder As System.Windows.Forms.ImageList
    Friend WithEvents buttonLast As System.Windows.Forms.Button
    Friend WithEvents buttonFirst As System.Windows.Forms.Button
End Class

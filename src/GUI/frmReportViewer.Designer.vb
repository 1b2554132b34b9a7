<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportViewer
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                RemoveHandler Application.ThreadException, AddressOf CrystalReport_UIThreadException
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReportViewer))
        Me.CrystalViewer = New CrystalDecisions.Windows.Forms.CrystalReportViewer()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonPrint = New System.Windows.Forms.ToolStripSplitButton()
        Me.ToolStripMenuItemPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemPrintSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButtonMail = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonExport = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonSearchText = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSplitButtonZoom = New System.Windows.Forms.ToolStripSplitButton()
        Me.PageWidthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WholePageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CustomizeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripLabelSpace = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripButtonFirstPage = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonPreviousPage = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabelCurrentPageNumber = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripTxtNumPage = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripLblTotPage = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripButtonNextPage = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonLastPage = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CrystalViewer
        '
        Me.CrystalViewer.ActiveViewIndex = -1
        Me.CrystalViewer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CrystalViewer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CrystalViewer.Cursor = System.Windows.Forms.Cursors.Default
        Me.CrystalViewer.DisplayStatusBar = False
        Me.CrystalViewer.DisplayToolbar = False
        Me.CrystalViewer.Location = New System.Drawing.Point(-6, 3)
        Me.CrystalViewer.Name = "CrystalViewer"
        Me.CrystalViewer.SelectionFormula = ""
        Me.CrystalViewer.ShowGroupTreeButton = False
        Me.CrystalViewer.Size = New System.Drawing.Size(765, 472)
        Me.CrystalViewer.TabIndex = 1
        Me.CrystalViewer.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None
        Me.CrystalViewer.ViewTimeSelectionFormula = ""
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(218, 111)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(101, 28)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "cmdClose"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonPrint, Me.ToolStripButtonMail, Me.ToolStripButtonExport, Me.ToolStripButtonSearchText, Me.ToolStripSplitButtonZoom, Me.ToolStripLabelSpace, Me.ToolStripButtonFirstPage, Me.ToolStripButtonPreviousPage, Me.ToolStripLabelCurrentPageNumber, Me.ToolStripTxtNumPage, Me.ToolStripLblTotPage, Me.ToolStripButtonNextPage, Me.ToolStripButtonLastPage})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip1.Size = New System.Drawing.Size(753, 31)
        Me.ToolStrip1.TabIndex = 2
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButtonPrint
        '
        Me.ToolStripButtonPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonPrint.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemPrint, Me.ToolStripMenuItemPrintSettings})
        Me.ToolStripButtonPrint.Image = CType(resources.GetObject("ToolStripButtonPrint.Image"), System.Drawing.Image)
        Me.ToolStripButtonPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonPrint.Name = "ToolStripButtonPrint"
        Me.ToolStripButtonPrint.Size = New System.Drawing.Size(40, 28)
        Me.ToolStripButtonPrint.Text = "ToolStripButton1"
        '
        'ToolStripMenuItemPrint
        '
        Me.ToolStripMenuItemPrint.Image = CType(resources.GetObject("ToolStripMenuItemPrint.Image"), System.Drawing.Image)
        Me.ToolStripMenuItemPrint.Name = "ToolStripMenuItemPrint"
        Me.ToolStripMenuItemPrint.Size = New System.Drawing.Size(187, 22)
        Me.ToolStripMenuItemPrint.Text = "ToolStripMenuItem1"
        '
        'ToolStripMenuItemPrintSettings
        '
        Me.ToolStripMenuItemPrintSettings.Image = CType(resources.GetObject("ToolStripMenuItemPrintSettings.Image"), System.Drawing.Image)
        Me.ToolStripMenuItemPrintSettings.Name = "ToolStripMenuItemPrintSettings"
        Me.ToolStripMenuItemPrintSettings.Size = New System.Drawing.Size(187, 22)
        Me.ToolStripMenuItemPrintSettings.Text = "ToolStripMenuItem10"
        '
        'ToolStripButtonMail
        '
        Me.ToolStripButtonMail.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonMail.Image = CType(resources.GetObject("ToolStripButtonMail.Image"), System.Drawing.Image)
        Me.ToolStripButtonMail.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonMail.Name = "ToolStripButtonMail"
        Me.ToolStripButtonMail.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButtonMail.Text = "ToolStripButton1"
        '
        'ToolStripButtonExport
        '
        Me.ToolStripButtonExport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonExport.Image = CType(resources.GetObject("ToolStripButtonExport.Image"), System.Drawing.Image)
        Me.ToolStripButtonExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonExport.Name = "ToolStripButtonExport"
        Me.ToolStripButtonExport.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButtonExport.Text = "ToolStripButton1"
        '
        'ToolStripButtonSearchText
        '
        Me.ToolStripButtonSearchText.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonSearchText.Image = CType(resources.GetObject("ToolStripButtonSearchText.Image"), System.Drawing.Image)
        Me.ToolStripButtonSearchText.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSearchText.Name = "ToolStripButtonSearchText"
        Me.ToolStripButtonSearchText.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButtonSearchText.Text = "ToolStripButton1"
        '
        'ToolStripSplitButtonZoom
        '
        Me.ToolStripSplitButtonZoom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSplitButtonZoom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PageWidthToolStripMenuItem, Me.WholePageToolStripMenuItem, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripMenuItem6, Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.CustomizeToolStripMenuItem})
        Me.ToolStripSplitButtonZoom.Image = CType(resources.GetObject("ToolStripSplitButtonZoom.Image"), System.Drawing.Image)
        Me.ToolStripSplitButtonZoom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButtonZoom.Name = "ToolStripSplitButtonZoom"
        Me.ToolStripSplitButtonZoom.Size = New System.Drawing.Size(40, 28)
        Me.ToolStripSplitButtonZoom.Text = "ToolStripSplitButton1"
        '
        'PageWidthToolStripMenuItem
        '
        Me.PageWidthToolStripMenuItem.Name = "PageWidthToolStripMenuItem"
        Me.PageWidthToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.PageWidthToolStripMenuItem.Tag = "1"
        Me.PageWidthToolStripMenuItem.Text = "Page width"
        '
        'WholePageToolStripMenuItem
        '
        Me.WholePageToolStripMenuItem.Name = "WholePageToolStripMenuItem"
        Me.WholePageToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.WholePageToolStripMenuItem.Tag = "2"
        Me.WholePageToolStripMenuItem.Text = "Whole page"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(146, 22)
        Me.ToolStripMenuItem2.Tag = "400"
        Me.ToolStripMenuItem2.Text = "400%"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(146, 22)
        Me.ToolStripMenuItem3.Tag = "300"
        Me.ToolStripMenuItem3.Text = "300%"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(146, 22)
        Me.ToolStripMenuItem4.Tag = "200"
        Me.ToolStripMenuItem4.Text = "200%"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(146, 22)
        Me.ToolStripMenuItem5.Tag = "150"
        Me.ToolStripMenuItem5.Text = "150%"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(146, 22)
        Me.ToolStripMenuItem6.Tag = "100"
        Me.ToolStripMenuItem6.Text = "100%"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(146, 22)
        Me.ToolStripMenuItem7.Tag = "75"
        Me.ToolStripMenuItem7.Text = "75%"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(146, 22)
        Me.ToolStripMenuItem8.Tag = "50"
        Me.ToolStripMenuItem8.Text = "50%"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(146, 22)
        Me.ToolStripMenuItem9.Tag = "25"
        Me.ToolStripMenuItem9.Text = "25%"
        '
        'CustomizeToolStripMenuItem
        '
        Me.CustomizeToolStripMenuItem.Name = "CustomizeToolStripMenuItem"
        Me.CustomizeToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.CustomizeToolStripMenuItem.Text = "Customize..."
        '
        'ToolStripLabelSpace
        '
        Me.ToolStripLabelSpace.Name = "ToolStripLabelSpace"
        Me.ToolStripLabelSpace.Size = New System.Drawing.Size(13, 28)
        Me.ToolStripLabelSpace.Text = "  "
        '
        'ToolStripButtonFirstPage
        '
        Me.ToolStripButtonFirstPage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonFirstPage.Enabled = False
        Me.ToolStripButtonFirstPage.Image = CType(resources.GetObject("ToolStripButtonFirstPage.Image"), System.Drawing.Image)
        Me.ToolStripButtonFirstPage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonFirstPage.Name = "ToolStripButtonFirstPage"
        Me.ToolStripButtonFirstPage.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButtonFirstPage.Text = "ToolStripButton1"
        '
        'ToolStripButtonPreviousPage
        '
        Me.ToolStripButtonPreviousPage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonPreviousPage.Enabled = False
        Me.ToolStripButtonPreviousPage.Image = CType(resources.GetObject("ToolStripButtonPreviousPage.Image"), System.Drawing.Image)
        Me.ToolStripButtonPreviousPage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonPreviousPage.Name = "ToolStripButtonPreviousPage"
        Me.ToolStripButtonPreviousPage.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButtonPreviousPage.Text = "ToolStripButton1"
        '
        'ToolStripLabelCurrentPageNumber
        '
        Me.ToolStripLabelCurrentPageNumber.Name = "ToolStripLabelCurrentPageNumber"
        Me.ToolStripLabelCurrentPageNumber.Size = New System.Drawing.Size(31, 28)
        Me.ToolStripLabelCurrentPageNumber.Text = "Page"
        '
        'ToolStripTxtNumPage
        '
        Me.ToolStripTxtNumPage.Name = "ToolStripTxtNumPage"
        Me.ToolStripTxtNumPage.Size = New System.Drawing.Size(20, 31)
        '
        'ToolStripLblTotPage
        '
        Me.ToolStripLblTotPage.Name = "ToolStripLblTotPage"
        Me.ToolStripLblTotPage.Size = New System.Drawing.Size(17, 28)
        Me.ToolStripLblTotPage.Text = "/n"
        '
        'ToolStripButtonNextPage
        '
        Me.ToolStripButtonNextPage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonNextPage.Enabled = False
        Me.ToolStripButtonNextPage.Image = CType(resources.GetObject("ToolStripButtonNextPage.Image"), System.Drawing.Image)
        Me.ToolStripButtonNextPage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonNextPage.Name = "ToolStripButtonNextPage"
        Me.ToolStripButtonNextPage.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButtonNextPage.Text = "ToolStripButton2"
        '
        'ToolStripButtonLastPage
        '
        Me.ToolStripButtonLastPage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLastPage.Enabled = False
        Me.ToolStripButtonLastPage.Image = CType(resources.GetObject("ToolStripButtonLastPage.Image"), System.Drawing.Image)
        Me.ToolStripButtonLastPage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonLastPage.Name = "ToolStripButtonLastPage"
        Me.ToolStripButtonLastPage.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButtonLastPage.Text = "ToolStripButton3"
        '
        'frmReportViewer
        '
        Me.AcceptButton = Me.cmdClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(753, 468)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.CrystalViewer)
        Me.Controls.Add(Me.cmdClose)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "frmReportViewer"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmReport"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CrystalViewer As CrystalDecisions.Windows.Forms.CrystalReportViewer
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonSearchText As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSplitButtonZoom As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents PageWidthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WholePageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CustomizeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonFirstPage As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonPreviousPage As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonNextPage As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLastPage As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabelCurrentPageNumber As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripButtonExport As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabelSpace As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripButtonPrint As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ToolStripMenuItemPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemPrintSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonMail As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripTxtNumPage As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripLblTotPage As System.Windows.Forms.ToolStripLabel
End Class

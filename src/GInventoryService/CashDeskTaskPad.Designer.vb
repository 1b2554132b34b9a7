<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CashDeskTaskPad
  Inherits TorvoZo.Windows.Forms.TaskPadControl

  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If (disposing) Then
      If (Not (components) Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
    '-------------------------------------------------------------------------
    If (Not _imageActionPad Is Nothing) Then _imageActionPad.Dispose()
    If (Not _imageFolderActionPad Is Nothing) Then _imageFolderActionPad.Dispose()
    If (Not _imagePreference Is Nothing) Then _imagePreference.Dispose()
    If (Not _imageSystemActionPad Is Nothing) Then _imageSystemActionPad.Dispose()
  End Sub

  'Wird vom Windows Form-Designer benötigt.
  Private components As System.ComponentModel.IContainer

  'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
  'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
  'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.pictureBoxProfile = New System.Windows.Forms.PictureBox
    Me.pictureBoxActionPad = New System.Windows.Forms.PictureBox
    Me.linkLabelActionPads = New System.Windows.Forms.LinkLabel
    Me.labelQtyActionPads = New System.Windows.Forms.Label
    Me.linkLabelPreferences = New System.Windows.Forms.LinkLabel
    Me.labelQtyPreferences = New System.Windows.Forms.Label
    Me.labelLoadActionPadsFromFolder = New System.Windows.Forms.LinkLabel
    Me.pictureFolderActionPad = New System.Windows.Forms.PictureBox
    Me.labelUpdateSystemActionPads = New System.Windows.Forms.LinkLabel
    Me.pictureSystemActionPad = New System.Windows.Forms.PictureBox
    Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog
    Me.FlowLayoutPanel = New System.Windows.Forms.FlowLayoutPanel
    Me.PanelActionPads = New System.Windows.Forms.Panel
    Me.PanelPreferences = New System.Windows.Forms.Panel
    Me.tabControlTaskPad.SuspendLayout()
    Me.tabPageGeneral.SuspendLayout()
    Me.tabPageAddIn.SuspendLayout()
    CType(Me.pictureBoxSymbol1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.pictureBoxSymbol2, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.pictureBoxProfile, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.pictureBoxActionPad, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.pictureFolderActionPad, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.pictureSystemActionPad, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.FlowLayoutPanel.SuspendLayout()
    Me.PanelActionPads.SuspendLayout()
    Me.PanelPreferences.SuspendLayout()
    Me.SuspendLayout()
    '
    'tabPageGeneral
    '
    Me.tabPageGeneral.Controls.Add(Me.FlowLayoutPanel)
    Me.tabPageGeneral.Controls.SetChildIndex(Me.FlowLayoutPanel, 0)
    Me.tabPageGeneral.Controls.SetChildIndex(Me.panelDocumentation, 0)
    Me.tabPageGeneral.Controls.SetChildIndex(Me.linkLabelTopicHelp, 0)
    Me.tabPageGeneral.Controls.SetChildIndex(Me.linkLabelGlossary, 0)
    Me.tabPageGeneral.Controls.SetChildIndex(Me.pictureBoxSymbol1, 0)
    Me.tabPageGeneral.Controls.SetChildIndex(Me.pictureBoxSymbol2, 0)
    '
    'tabPageAddIn
    '
    Me.tabPageAddIn.Controls.Add(Me.labelUpdateSystemActionPads)
    Me.tabPageAddIn.Controls.Add(Me.pictureSystemActionPad)
    Me.tabPageAddIn.Controls.Add(Me.labelLoadActionPadsFromFolder)
    Me.tabPageAddIn.Controls.Add(Me.pictureFolderActionPad)
    '
    'pictureBoxProfile
    '
    Me.pictureBoxProfile.Location = New System.Drawing.Point(6, 4)
    Me.pictureBoxProfile.Name = "pictureBoxProfile"
    Me.pictureBoxProfile.Size = New System.Drawing.Size(16, 16)
    Me.pictureBoxProfile.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.pictureBoxProfile.TabIndex = 118
    Me.pictureBoxProfile.TabStop = False
    '
    'pictureBoxActionPad
    '
    Me.pictureBoxActionPad.Location = New System.Drawing.Point(6, 4)
    Me.pictureBoxActionPad.Name = "pictureBoxActionPad"
    Me.pictureBoxActionPad.Size = New System.Drawing.Size(16, 16)
    Me.pictureBoxActionPad.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
    Me.pictureBoxActionPad.TabIndex = 117
    Me.pictureBoxActionPad.TabStop = False
    '
    'linkLabelActionPads
    '
    Me.linkLabelActionPads.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(116, Byte), Integer))
    Me.linkLabelActionPads.AutoSize = True
    Me.linkLabelActionPads.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.linkLabelActionPads.ForeColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(116, Byte), Integer))
    Me.linkLabelActionPads.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
    Me.linkLabelActionPads.LinkColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(116, Byte), Integer))
    Me.linkLabelActionPads.Location = New System.Drawing.Point(32, 4)
    Me.linkLabelActionPads.Name = "linkLabelActionPads"
    Me.linkLabelActionPads.Size = New System.Drawing.Size(98, 16)
    Me.linkLabelActionPads.TabIndex = 116
    Me.linkLabelActionPads.TabStop = True
    Me.linkLabelActionPads.Text = "_Action Pads:"
    Me.linkLabelActionPads.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.linkLabelActionPads.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(0, Byte), Integer))
    '
    'labelQtyActionPads
    '
    Me.labelQtyActionPads.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.labelQtyActionPads.AutoSize = True
    Me.labelQtyActionPads.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.labelQtyActionPads.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.labelQtyActionPads.Location = New System.Drawing.Point(302, 4)
    Me.labelQtyActionPads.Name = "labelQtyActionPads"
    Me.labelQtyActionPads.RightToLeft = System.Windows.Forms.RightToLeft.Yes
    Me.labelQtyActionPads.Size = New System.Drawing.Size(31, 16)
    Me.labelQtyActionPads.TabIndex = 115
    Me.labelQtyActionPads.Text = "Qty"
    Me.labelQtyActionPads.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'linkLabelPreferences
    '
    Me.linkLabelPreferences.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(116, Byte), Integer))
    Me.linkLabelPreferences.AutoSize = True
    Me.linkLabelPreferences.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.linkLabelPreferences.ForeColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(116, Byte), Integer))
    Me.linkLabelPreferences.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
    Me.linkLabelPreferences.LinkColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(116, Byte), Integer))
    Me.linkLabelPreferences.Location = New System.Drawing.Point(32, 4)
    Me.linkLabelPreferences.Name = "linkLabelPreferences"
    Me.linkLabelPreferences.Size = New System.Drawing.Size(100, 16)
    Me.linkLabelPreferences.TabIndex = 114
    Me.linkLabelPreferences.TabStop = True
    Me.linkLabelPreferences.Text = "_Preferences:"
    Me.linkLabelPreferences.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.linkLabelPreferences.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(0, Byte), Integer))
    '
    'labelQtyPreferences
    '
    Me.labelQtyPreferences.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.labelQtyPreferences.AutoSize = True
    Me.labelQtyPreferences.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.labelQtyPreferences.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.labelQtyPreferences.Location = New System.Drawing.Point(302, 4)
    Me.labelQtyPreferences.Name = "labelQtyPreferences"
    Me.labelQtyPreferences.RightToLeft = System.Windows.Forms.RightToLeft.Yes
    Me.labelQtyPreferences.Size = New System.Drawing.Size(31, 16)
    Me.labelQtyPreferences.TabIndex = 113
    Me.labelQtyPreferences.Text = "Qty"
    Me.labelQtyPreferences.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'labelLoadActionPadsFromFolder
    '
    Me.labelLoadActionPadsFromFolder.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(116, Byte), Integer))
    Me.labelLoadActionPadsFromFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.labelLoadActionPadsFromFolder.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.labelLoadActionPadsFromFolder.ForeColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(116, Byte), Integer))
    Me.labelLoadActionPadsFromFolder.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
    Me.labelLoadActionPadsFromFolder.LinkColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(116, Byte), Integer))
    Me.labelLoadActionPadsFromFolder.Location = New System.Drawing.Point(72, 73)
    Me.labelLoadActionPadsFromFolder.Name = "labelLoadActionPadsFromFolder"
    Me.labelLoadActionPadsFromFolder.Size = New System.Drawing.Size(719, 50)
    Me.labelLoadActionPadsFromFolder.TabIndex = 118
    Me.labelLoadActionPadsFromFolder.TabStop = True
    Me.labelLoadActionPadsFromFolder.Text = "Load Action Pads from folder"
    Me.labelLoadActionPadsFromFolder.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(0, Byte), Integer))
    '
    'pictureFolderActionPad
    '
    Me.pictureFolderActionPad.Location = New System.Drawing.Point(48, 73)
    Me.pictureFolderActionPad.Name = "pictureFolderActionPad"
    Me.pictureFolderActionPad.Size = New System.Drawing.Size(16, 16)
    Me.pictureFolderActionPad.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
    Me.pictureFolderActionPad.TabIndex = 119
    Me.pictureFolderActionPad.TabStop = False
    '
    'labelUpdateSystemActionPads
    '
    Me.labelUpdateSystemActionPads.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(116, Byte), Integer))
    Me.labelUpdateSystemActionPads.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.labelUpdateSystemActionPads.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.labelUpdateSystemActionPads.ForeColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(116, Byte), Integer))
    Me.labelUpdateSystemActionPads.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
    Me.labelUpdateSystemActionPads.LinkColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(116, Byte), Integer))
    Me.labelUpdateSystemActionPads.Location = New System.Drawing.Point(72, 29)
    Me.labelUpdateSystemActionPads.Name = "labelUpdateSystemActionPads"
    Me.labelUpdateSystemActionPads.Size = New System.Drawing.Size(719, 36)
    Me.labelUpdateSystemActionPads.TabIndex = 120
    Me.labelUpdateSystemActionPads.TabStop = True
    Me.labelUpdateSystemActionPads.Text = "Update system action pads"
    Me.labelUpdateSystemActionPads.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(0, Byte), Integer))
    '
    'pictureSystemActionPad
    '
    Me.pictureSystemActionPad.Location = New System.Drawing.Point(48, 29)
    Me.pictureSystemActionPad.Name = "pictureSystemActionPad"
    Me.pictureSystemActionPad.Size = New System.Drawing.Size(16, 16)
    Me.pictureSystemActionPad.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
    Me.pictureSystemActionPad.TabIndex = 121
    Me.pictureSystemActionPad.TabStop = False
    '
    'FolderBrowserDialog
    '
    Me.FolderBrowserDialog.ShowNewFolderButton = False
    '
    'FlowLayoutPanel
    '
    Me.FlowLayoutPanel.Controls.Add(Me.PanelActionPads)
    Me.FlowLayoutPanel.Controls.Add(Me.PanelPreferences)
    Me.FlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
    Me.FlowLayoutPanel.Location = New System.Drawing.Point(60, 60)
    Me.FlowLayoutPanel.Name = "FlowLayoutPanel"
    Me.FlowLayoutPanel.Size = New System.Drawing.Size(358, 140)
    Me.FlowLayoutPanel.TabIndex = 119
    '
    'PanelActionPads
    '
    Me.PanelActionPads.Controls.Add(Me.linkLabelActionPads)
    Me.PanelActionPads.Controls.Add(Me.labelQtyActionPads)
    Me.PanelActionPads.Controls.Add(Me.pictureBoxActionPad)
    Me.PanelActionPads.Location = New System.Drawing.Point(3, 3)
    Me.PanelActionPads.Name = "PanelActionPads"
    Me.PanelActionPads.Size = New System.Drawing.Size(337, 26)
    Me.PanelActionPads.TabIndex = 0
    '
    'PanelPreferences
    '
    Me.PanelPreferences.Controls.Add(Me.labelQtyPreferences)
    Me.PanelPreferences.Controls.Add(Me.linkLabelPreferences)
    Me.PanelPreferences.Controls.Add(Me.pictureBoxProfile)
    Me.PanelPreferences.Location = New System.Drawing.Point(3, 35)
    Me.PanelPreferences.Name = "PanelPreferences"
    Me.PanelPreferences.Size = New System.Drawing.Size(337, 26)
    Me.PanelPreferences.TabIndex = 1
    '
    'CashDeskTaskPad
    '
    Me.Name = "CashDeskTaskPad"
    Me.TabPages = CType((TorvoZo.Windows.Forms.DisplayedTabPages.General Or TorvoZo.Windows.Forms.DisplayedTabPages.AddIn), TorvoZo.Windows.Forms.DisplayedTabPages)
    Me.tabControlTaskPad.ResumeLayout(False)
    Me.tabPageGeneral.ResumeLayout(False)
    Me.tabPageAddIn.ResumeLayout(False)
    CType(Me.pictureBoxSymbol1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.pictureBoxSymbol2, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.pictureBoxProfile, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.pictureBoxActionPad, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.pictureFolderActionPad, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.pictureSystemActionPad, System.ComponentModel.ISupportInitialize).EndInit()
    Me.FlowLayoutPanel.ResumeLayout(False)
    Me.PanelActionPads.ResumeLayout(False)
    Me.PanelActionPads.PerformLayout()
    Me.PanelPreferences.ResumeLayout(False)
    Me.PanelPreferences.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  '-------------------------------------------------------------------------------
  Private WithEvents linkLabelActionPads As System.Windows.Forms.LinkLabel
  Private WithEvents labelQtyActionPads As System.Windows.Forms.Label
  '-------------------------------------------------------------------------------
  Private WithEvents linkLabelPreferences As System.Windows.Forms.LinkLabel
  Private WithEvents labelQtyPreferences As System.Windows.Forms.Label
  '-------------------------------------------------------------------------------
  Private WithEvents labelLoadActionPadsFromFolder As System.Windows.Forms.LinkLabel
  Private WithEvents labelUpdateSystemActionPads As System.Windows.Forms.LinkLabel
  '-------------------------------------------------------------------------------
  Private WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
  Private WithEvents pictureFolderActionPad As System.Windows.Forms.PictureBox
  Private WithEvents pictureSystemActionPad As System.Windows.Forms.PictureBox
  '-------------------------------------------------------------------------------
  Private WithEvents FlowLayoutPanel As System.Windows.Forms.FlowLayoutPanel
  Private WithEvents PanelActionPads As System.Windows.Forms.Panel
  Private WithEvents pictureBoxProfile As System.Windows.Forms.PictureBox
  Private WithEvents pictureBoxActionPad As System.Windows.Forms.PictureBox
  Private WithEvents PanelPreferences As System.Windows.Forms.Panel
End Class

Imports GData

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TicketingTaskPad
Inherits TorvoZo.Windows.Forms.TaskPadControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)

        If (Not (_imageActionPad Is Nothing)) Then
            _imageActionPad.Dispose()
        End If
        If (Not (_imageDataPresentation Is Nothing)) Then
            _imageDataPresentation.Dispose()
        End If
        If (Not (_imagePreference Is Nothing)) Then
            _imagePreference.Dispose()
        End If
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.linkLabelCashDesk = New System.Windows.Forms.LinkLabel()
		Me.pictureBoxProfile = New System.Windows.Forms.PictureBox()
		Me.pictureBoxActionPad = New System.Windows.Forms.PictureBox()
		Me.linkLabelActionPads = New System.Windows.Forms.LinkLabel()
		Me.labelQtyActionPads = New System.Windows.Forms.Label()
		Me.linkLabelPreferences = New System.Windows.Forms.LinkLabel()
		Me.labelQtyPreferences = New System.Windows.Forms.Label()
		Me.linkLabelDataPresentation = New System.Windows.Forms.LinkLabel()
		Me.labelQtyDataPresentation = New System.Windows.Forms.Label()
		Me.pictureBoxDataPresentation = New System.Windows.Forms.PictureBox()
		Me.FlowLayoutPanel = New System.Windows.Forms.FlowLayoutPanel()
		Me.PanelDataPresentations = New System.Windows.Forms.Panel()
		Me.PanelCashDesk = New System.Windows.Forms.Panel()
		Me.PanelActionPads = New System.Windows.Forms.Panel()
		Me.PanelPreferences = New System.Windows.Forms.Panel()
		Me.tabControlTaskPad.SuspendLayout()
		Me.tabPageGeneral.SuspendLayout()
		CType(Me.pictureBoxSymbol1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.pictureBoxSymbol2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.pictureBoxProfile, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.pictureBoxActionPad, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.pictureBoxDataPresentation, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.FlowLayoutPanel.SuspendLayout()
		Me.PanelDataPresentations.SuspendLayout()
		Me.PanelCashDesk.SuspendLayout()
		Me.PanelActionPads.SuspendLayout()
		Me.PanelPreferences.SuspendLayout()
		Me.SuspendLayout()
		'
		'tabPageGeneral
		'
		Me.tabPageGeneral.Controls.Add(Me.FlowLayoutPanel)
		Me.tabPageGeneral.Controls.SetChildIndex(Me.panelDocumentation, 0)
		Me.tabPageGeneral.Controls.SetChildIndex(Me.linkLabelTopicHelp, 0)
		Me.tabPageGeneral.Controls.SetChildIndex(Me.linkLabelGlossary, 0)
		Me.tabPageGeneral.Controls.SetChildIndex(Me.pictureBoxSymbol1, 0)
		Me.tabPageGeneral.Controls.SetChildIndex(Me.pictureBoxSymbol2, 0)
		Me.tabPageGeneral.Controls.SetChildIndex(Me.FlowLayoutPanel, 0)
		'
		'linkLabelCashDesk
		'
		Me.linkLabelCashDesk.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(116, Byte), Integer))
		Me.linkLabelCashDesk.AutoSize = True
		Me.linkLabelCashDesk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.linkLabelCashDesk.ForeColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(116, Byte), Integer))
		Me.linkLabelCashDesk.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
		Me.linkLabelCashDesk.LinkColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(116, Byte), Integer))
		Me.linkLabelCashDesk.Location = New System.Drawing.Point(3, 4)
		Me.linkLabelCashDesk.Name = "linkLabelCashDesk"
		Me.linkLabelCashDesk.Size = New System.Drawing.Size(82, 16)
		Me.linkLabelCashDesk.TabIndex = 67
		Me.linkLabelCashDesk.TabStop = True
		Me.linkLabelCashDesk.Text = "_Cash Desk"
		Me.linkLabelCashDesk.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.linkLabelCashDesk.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(0, Byte), Integer))
		'
		'pictureBoxProfile
		'
		Me.pictureBoxProfile.Location = New System.Drawing.Point(35, 4)
		Me.pictureBoxProfile.Name = "pictureBoxProfile"
		Me.pictureBoxProfile.Size = New System.Drawing.Size(16, 16)
		Me.pictureBoxProfile.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.pictureBoxProfile.TabIndex = 112
		Me.pictureBoxProfile.TabStop = False
		'
		'pictureBoxActionPad
		'
		Me.pictureBoxActionPad.Location = New System.Drawing.Point(35, 4)
		Me.pictureBoxActionPad.Name = "pictureBoxActionPad"
		Me.pictureBoxActionPad.Size = New System.Drawing.Size(16, 16)
		Me.pictureBoxActionPad.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
		Me.pictureBoxActionPad.TabIndex = 111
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
		Me.linkLabelActionPads.Location = New System.Drawing.Point(64, 5)
		Me.linkLabelActionPads.Name = "linkLabelActionPads"
		Me.linkLabelActionPads.Size = New System.Drawing.Size(98, 16)
		Me.linkLabelActionPads.TabIndex = 110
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
		Me.labelQtyActionPads.TabIndex = 109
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
		Me.linkLabelPreferences.Location = New System.Drawing.Point(64, 4)
		Me.linkLabelPreferences.Name = "linkLabelPreferences"
		Me.linkLabelPreferences.Size = New System.Drawing.Size(100, 16)
		Me.linkLabelPreferences.TabIndex = 108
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
		Me.labelQtyPreferences.TabIndex = 107
		Me.labelQtyPreferences.Text = "Qty"
		Me.labelQtyPreferences.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'linkLabelDataPresentation
		'
		Me.linkLabelDataPresentation.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(116, Byte), Integer))
		Me.linkLabelDataPresentation.AutoSize = True
		Me.linkLabelDataPresentation.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.linkLabelDataPresentation.ForeColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(116, Byte), Integer))
		Me.linkLabelDataPresentation.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
		Me.linkLabelDataPresentation.LinkColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(116, Byte), Integer))
		Me.linkLabelDataPresentation.Location = New System.Drawing.Point(32, 4)
		Me.linkLabelDataPresentation.Name = "linkLabelDataPresentation"
		Me.linkLabelDataPresentation.Size = New System.Drawing.Size(142, 16)
		Me.linkLabelDataPresentation.TabIndex = 113
		Me.linkLabelDataPresentation.TabStop = True
		Me.linkLabelDataPresentation.Text = "_Data Presentations"
		Me.linkLabelDataPresentation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.linkLabelDataPresentation.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(0, Byte), Integer))
		'
		'labelQtyDataPresentation
		'
		Me.labelQtyDataPresentation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.labelQtyDataPresentation.AutoSize = True
		Me.labelQtyDataPresentation.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.labelQtyDataPresentation.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.labelQtyDataPresentation.Location = New System.Drawing.Point(302, 4)
		Me.labelQtyDataPresentation.Name = "labelQtyDataPresentation"
		Me.labelQtyDataPresentation.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.labelQtyDataPresentation.Size = New System.Drawing.Size(31, 16)
		Me.labelQtyDataPresentation.TabIndex = 114
		Me.labelQtyDataPresentation.Text = "Qty"
		Me.labelQtyDataPresentation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'pictureBoxDataPresentation
		'
		Me.pictureBoxDataPresentation.Location = New System.Drawing.Point(6, 4)
		Me.pictureBoxDataPresentation.Name = "pictureBoxDataPresentation"
		Me.pictureBoxDataPresentation.Size = New System.Drawing.Size(16, 16)
		Me.pictureBoxDataPresentation.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
		Me.pictureBoxDataPresentation.TabIndex = 115
		Me.pictureBoxDataPresentation.TabStop = False
		'
		'FlowLayoutPanel
		'
		Me.FlowLayoutPanel.Controls.Add(Me.PanelDataPresentations)
		Me.FlowLayoutPanel.Controls.Add(Me.PanelCashDesk)
		Me.FlowLayoutPanel.Controls.Add(Me.PanelActionPads)
		Me.FlowLayoutPanel.Controls.Add(Me.PanelPreferences)
		Me.FlowLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
		Me.FlowLayoutPanel.Location = New System.Drawing.Point(60, 60)
		Me.FlowLayoutPanel.Name = "FlowLayoutPanel"
		Me.FlowLayoutPanel.Size = New System.Drawing.Size(358, 140)
		Me.FlowLayoutPanel.TabIndex = 116
		'
		'PanelDataPresentations
		'
		Me.PanelDataPresentations.Controls.Add(Me.labelQtyDataPresentation)
		Me.PanelDataPresentations.Controls.Add(Me.pictureBoxDataPresentation)
		Me.PanelDataPresentations.Controls.Add(Me.linkLabelDataPresentation)
		Me.PanelDataPresentations.Location = New System.Drawing.Point(3, 3)
		Me.PanelDataPresentations.Name = "PanelDataPresentations"
		Me.PanelDataPresentations.Size = New System.Drawing.Size(337, 26)
		Me.PanelDataPresentations.TabIndex = 0
		'
		'PanelCashDesk
		'
		Me.PanelCashDesk.Controls.Add(Me.linkLabelCashDesk)
		Me.PanelCashDesk.Location = New System.Drawing.Point(3, 35)
		Me.PanelCashDesk.Name = "PanelCashDesk"
		Me.PanelCashDesk.Size = New System.Drawing.Size(337, 26)
		Me.PanelCashDesk.TabIndex = 1
		'
		'PanelActionPads
		'
		Me.PanelActionPads.Controls.Add(Me.linkLabelActionPads)
		Me.PanelActionPads.Controls.Add(Me.labelQtyActionPads)
		Me.PanelActionPads.Controls.Add(Me.pictureBoxActionPad)
		Me.PanelActionPads.Location = New System.Drawing.Point(3, 67)
		Me.PanelActionPads.Name = "PanelActionPads"
		Me.PanelActionPads.Size = New System.Drawing.Size(337, 26)
		Me.PanelActionPads.TabIndex = 2
		'
		'PanelPreferences
		'
		Me.PanelPreferences.Controls.Add(Me.linkLabelPreferences)
		Me.PanelPreferences.Controls.Add(Me.pictureBoxProfile)
		Me.PanelPreferences.Controls.Add(Me.labelQtyPreferences)
		Me.PanelPreferences.Location = New System.Drawing.Point(3, 99)
		Me.PanelPreferences.Name = "PanelPreferences"
		Me.PanelPreferences.Size = New System.Drawing.Size(337, 26)
		Me.PanelPreferences.TabIndex = 3
		'
		'TicketingTaskPad
		'
		Me.Name = "TicketingTaskPad"
		Me.TabPages = TorvoZo.Windows.Forms.DisplayedTabPages.TopicDescription
		Me.tabControlTaskPad.ResumeLayout(False)
		Me.tabPageGeneral.ResumeLayout(False)
		CType(Me.pictureBoxSymbol1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.pictureBoxSymbol2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.pictureBoxProfile, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.pictureBoxActionPad, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.pictureBoxDataPresentation, System.ComponentModel.ISupportInitialize).EndInit()
		Me.FlowLayoutPanel.ResumeLayout(False)
		Me.PanelDataPresentations.ResumeLayout(False)
		Me.PanelDataPresentations.PerformLayout()
		Me.PanelCashDesk.ResumeLayout(False)
		Me.PanelCashDesk.PerformLayout()
		Me.PanelActionPads.ResumeLayout(False)
		Me.PanelActionPads.PerformLayout()
		Me.PanelPreferences.ResumeLayout(False)
		Me.PanelPreferences.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
    Private WithEvents linkLabelCashDesk As System.Windows.Forms.LinkLabel
    Private WithEvents linkLabelActionPads As System.Windows.Forms.LinkLabel
    Private WithEvents labelQtyActionPads As System.Windows.Forms.Label
    Private WithEvents linkLabelPreferences As System.Windows.Forms.LinkLabel
    Private WithEvents labelQtyPreferences As System.Windows.Forms.Label
    Private WithEvents labelQtyDataPresentation As System.Windows.Forms.Label
    Private WithEvents linkLabelDataPresentation As System.Windows.Forms.LinkLabel

    Private WithEvents FlowLayoutPanel As System.Windows.Forms.FlowLayoutPanel
    Private WithEvents pictureBoxProfile As System.Windows.Forms.PictureBox
    Private WithEvents pictureBoxActionPad As System.Windows.Forms.PictureBox
    Private WithEvents pictureBoxDataPresentation As System.Windows.Forms.PictureBox
    Private WithEvents PanelDataPresentations As System.Windows.Forms.Panel
    Private WithEvents PanelCashDesk As System.Windows.Forms.Panel
    Private WithEvents PanelActionPads As System.Windows.Forms.Panel
    Private WithEvents PanelPreferences As System.Windows.Forms.Panel
End Class

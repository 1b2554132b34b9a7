Partial Class mdiPaper
#Region "Windows Form Designer generated code "
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiPaper))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ChkCashDeskStock = New System.Windows.Forms.CheckBox
        Me.FrmStock = New System.Windows.Forms.GroupBox
        Me.TDBStock = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.cmdDelStk = New System.Windows.Forms.Button
        Me.cmdNewStk = New System.Windows.Forms.Button
        Me.MskPrice = New GXNumeric.GNumeric
        Me.chkStock = New System.Windows.Forms.CheckBox
        Me.fraId = New System.Windows.Forms.GroupBox
        Me.lblCompanyCodeValue = New System.Windows.Forms.Label
        Me.lblCompanyCode = New System.Windows.Forms.Label
        Me.picPaper = New System.Windows.Forms.PictureBox
        Me.mskCode = New GXMask.GMask
        Me.lblCodeValue = New System.Windows.Forms.Label
        Me.lblCode = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.mskLabel = New GXMask.GMask
        Me.lblLabel = New System.Windows.Forms.Label
        Me.lblQte = New System.Windows.Forms.Label
        Me.FrmStock.SuspendLayout()
        CType(Me.TDBStock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MskPrice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraId.SuspendLayout()
        CType(Me.picPaper, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ChkCashDeskStock
        '
        Me.ChkCashDeskStock.BackColor = System.Drawing.SystemColors.Control
        Me.ChkCashDeskStock.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChkCashDeskStock.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkCashDeskStock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChkCashDeskStock.Location = New System.Drawing.Point(26, 144)
        Me.ChkCashDeskStock.Name = "ChkCashDeskStock"
        Me.ChkCashDeskStock.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChkCashDeskStock.Size = New System.Drawing.Size(295, 23)
        Me.ChkCashDeskStock.TabIndex = 4
        Me.ChkCashDeskStock.Text = "CashDeskStock"
        Me.ChkCashDeskStock.UseVisualStyleBackColor = False
        '
        'FrmStock
        '
        Me.FrmStock.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FrmStock.BackColor = System.Drawing.SystemColors.Control
        Me.FrmStock.Controls.Add(Me.TDBStock)
        Me.FrmStock.Controls.Add(Me.cmdDelStk)
        Me.FrmStock.Controls.Add(Me.cmdNewStk)
        Me.FrmStock.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FrmStock.Location = New System.Drawing.Point(15, 176)
        Me.FrmStock.Name = "FrmStock"
        Me.FrmStock.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrmStock.Size = New System.Drawing.Size(583, 160)
        Me.FrmStock.TabIndex = 7
        Me.FrmStock.TabStop = False
        Me.FrmStock.Text = "Stock"
        Me.FrmStock.UseCompatibleTextRendering = True
        '
        'TDBStock
        '
        Me.TDBStock.AllowColMove = False
        Me.TDBStock.AllowSort = False
        Me.TDBStock.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TDBStock.CaptionHeight = 17
        Me.TDBStock.ExtendRightColumn = True
        Me.TDBStock.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TDBStock.GroupByCaption = "Drag a column header here to group by that column"
        Me.TDBStock.Images.Add(CType(resources.GetObject("TDBStock.Images"), System.Drawing.Image))
        Me.TDBStock.Location = New System.Drawing.Point(22, 24)
        Me.TDBStock.Name = "TDBStock"
        Me.TDBStock.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.TDBStock.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.TDBStock.PreviewInfo.ZoomFactor = 75.0R
        Me.TDBStock.PrintInfo.PageSettings = CType(resources.GetObject("TDBStock.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.TDBStock.RowHeight = 15
        Me.TDBStock.Size = New System.Drawing.Size(543, 88)
        Me.TDBStock.TabIndex = 10
        Me.TDBStock.Text = "C1TrueDBGrid1"
        Me.TDBStock.PropBag = resources.GetString("TDBStock.PropBag")
        '
        'cmdDelStk
        '
        Me.cmdDelStk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelStk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelStk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelStk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelStk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelStk.Location = New System.Drawing.Point(477, 120)
        Me.cmdDelStk.Name = "cmdDelStk"
        Me.cmdDelStk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelStk.Size = New System.Drawing.Size(88, 27)
        Me.cmdDelStk.TabIndex = 7
        Me.cmdDelStk.Text = "cmdDelStk"
        Me.cmdDelStk.UseVisualStyleBackColor = True
        '
        'cmdNewStk
        '
        Me.cmdNewStk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNewStk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNewStk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNewStk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNewStk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNewStk.Location = New System.Drawing.Point(383, 120)
        Me.cmdNewStk.Name = "cmdNewStk"
        Me.cmdNewStk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNewStk.Size = New System.Drawing.Size(88, 27)
        Me.cmdNewStk.TabIndex = 6
        Me.cmdNewStk.Text = "cmdNewStk"
        Me.cmdNewStk.UseVisualStyleBackColor = True
        '
        'MskPrice
        '
        Me.MskPrice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MskPrice.BackColor = System.Drawing.SystemColors.Window
        Me.MskPrice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MskPrice.FontSize = CType(10, Short)
        Me.MskPrice.GAllowEmpty = False
        Me.MskPrice.GEnabled = True
        Me.MskPrice.Location = New System.Drawing.Point(474, 119)
        Me.MskPrice.Name = "MskPrice"
        Me.MskPrice.Negative = False
        Me.MskPrice.Size = New System.Drawing.Size(124, 23)
        Me.MskPrice.TabIndex = 6
        Me.MskPrice.ViewFormat = ""
        '
        'chkStock
        '
        Me.chkStock.BackColor = System.Drawing.SystemColors.Control
        Me.chkStock.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkStock.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkStock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkStock.Location = New System.Drawing.Point(26, 119)
        Me.chkStock.Name = "chkStock"
        Me.chkStock.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkStock.Size = New System.Drawing.Size(254, 23)
        Me.chkStock.TabIndex = 3
        Me.chkStock.Text = "chkSequential"
        Me.chkStock.UseVisualStyleBackColor = False
        '
        'fraId
        '
        Me.fraId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraId.BackColor = System.Drawing.SystemColors.Control
        Me.fraId.Controls.Add(Me.lblCompanyCodeValue)
        Me.fraId.Controls.Add(Me.lblCompanyCode)
        Me.fraId.Controls.Add(Me.picPaper)
        Me.fraId.Controls.Add(Me.mskCode)
        Me.fraId.Controls.Add(Me.lblCodeValue)
        Me.fraId.Controls.Add(Me.lblCode)
        Me.fraId.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraId.Location = New System.Drawing.Point(11, 8)
        Me.fraId.Name = "fraId"
        Me.fraId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraId.Size = New System.Drawing.Size(587, 68)
        Me.fraId.TabIndex = 0
        Me.fraId.TabStop = False
        Me.fraId.Text = "Identification"
        Me.fraId.UseCompatibleTextRendering = True
        '
        'lblCompanyCodeValue
        '
        Me.lblCompanyCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompanyCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompanyCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCompanyCodeValue.Location = New System.Drawing.Point(331, 29)
        Me.lblCompanyCodeValue.Name = "lblCompanyCodeValue"
        Me.lblCompanyCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyCodeValue.Size = New System.Drawing.Size(77, 16)
        Me.lblCompanyCodeValue.TabIndex = 3
        Me.lblCompanyCodeValue.Text = "CompanyCodeValue"
        '
        'lblCompanyCode
        '
        Me.lblCompanyCode.AutoSize = True
        Me.lblCompanyCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCompanyCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompanyCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompanyCode.Location = New System.Drawing.Point(226, 29)
        Me.lblCompanyCode.Name = "lblCompanyCode"
        Me.lblCompanyCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompanyCode.Size = New System.Drawing.Size(99, 16)
        Me.lblCompanyCode.TabIndex = 2
        Me.lblCompanyCode.Text = "CompanyCode :"
        '
        'picPaper
        '
        Me.picPaper.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.picPaper.Cursor = System.Windows.Forms.Cursors.Default
        Me.picPaper.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picPaper.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picPaper.Image = CType(resources.GetObject("picPaper.Image"), System.Drawing.Image)
        Me.picPaper.Location = New System.Drawing.Point(546, 21)
        Me.picPaper.Name = "picPaper"
        Me.picPaper.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picPaper.Size = New System.Drawing.Size(32, 32)
        Me.picPaper.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picPaper.TabIndex = 13
        Me.picPaper.TabStop = False
        '
        'mskCode
        '
        Me.mskCode.BackColor = System.Drawing.SystemColors.Window
        Me.mskCode.BorderStyle = CType(1, Short)
        Me.mskCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskCode.FontBold = False
        Me.mskCode.FontSize = CType(10, Short)
        Me.mskCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.mskCode.GEnabled = True
        Me.mskCode.Location = New System.Drawing.Point(70, 26)
        Me.mskCode.Mask = "AAAAA"
        Me.mskCode.MaxLength = CType(0, Short)
        Me.mskCode.Name = "mskCode"
        Me.mskCode.PasswordChar = ""
        Me.mskCode.PromptInclude = False
        Me.mskCode.Size = New System.Drawing.Size(84, 23)
        Me.mskCode.TabIndex = 1
        Me.mskCode.UpperLower = False
        '
        'lblCodeValue
        '
        Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblCodeValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCodeValue.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCodeValue.Location = New System.Drawing.Point(62, 29)
        Me.lblCodeValue.Name = "lblCodeValue"
        Me.lblCodeValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCodeValue.Size = New System.Drawing.Size(77, 16)
        Me.lblCodeValue.TabIndex = 4
        Me.lblCodeValue.Text = "WWWWW"
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCode.Location = New System.Drawing.Point(15, 29)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCode.Size = New System.Drawing.Size(46, 16)
        Me.lblCode.TabIndex = 0
        Me.lblCode.Text = "&Code :"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(346, 348)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(431, 348)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "&Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(518, 348)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(80, 27)
        Me.cmdHelp.TabIndex = 10
        Me.cmdHelp.Text = "A&ide"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'mskLabel
        '
        Me.mskLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskLabel.BackColor = System.Drawing.SystemColors.Window
        Me.mskLabel.BorderStyle = CType(1, Short)
        Me.mskLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskLabel.FontBold = False
        Me.mskLabel.FontSize = CType(10, Short)
        Me.mskLabel.GEnabled = True
        Me.mskLabel.Location = New System.Drawing.Point(81, 82)
        Me.mskLabel.Mask = Nothing
        Me.mskLabel.MaxLength = CType(32, Short)
        Me.mskLabel.Name = "mskLabel"
        Me.mskLabel.PasswordChar = ""
        Me.mskLabel.PromptInclude = False
        Me.mskLabel.Size = New System.Drawing.Size(517, 23)
        Me.mskLabel.TabIndex = 2
        Me.mskLabel.UpperLower = True
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel.Location = New System.Drawing.Point(24, 85)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel.Size = New System.Drawing.Size(53, 16)
        Me.lblLabel.TabIndex = 1
        Me.lblLabel.Text = "&Libellé :"
        '
        'lblQte
        '
        Me.lblQte.AutoSize = True
        Me.lblQte.BackColor = System.Drawing.SystemColors.Control
        Me.lblQte.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblQte.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQte.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblQte.Location = New System.Drawing.Point(363, 122)
        Me.lblQte.Name = "lblQte"
        Me.lblQte.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblQte.Size = New System.Drawing.Size(45, 16)
        Me.lblQte.TabIndex = 5
        Me.lblQte.Text = "&Price :"
        '
        'mdiPaper
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(610, 384)
        Me.Controls.Add(Me.ChkCashDeskStock)
        Me.Controls.Add(Me.FrmStock)
        Me.Controls.Add(Me.MskPrice)
        Me.Controls.Add(Me.chkStock)
        Me.Controls.Add(Me.fraId)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.mskLabel)
        Me.Controls.Add(Me.lblLabel)
        Me.Controls.Add(Me.lblQte)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 32)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(618, 418)
        Me.Name = "mdiPaper"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "mdiPaper"
        Me.FrmStock.ResumeLayout(False)
        CType(Me.TDBStock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MskPrice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraId.ResumeLayout(False)
        Me.fraId.PerformLayout()
        CType(Me.picPaper, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mskLabel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ChkCashDeskStock As System.Windows.Forms.CheckBox
    Public WithEvents cmdDelStk As System.Windows.Forms.Button
    Public WithEvents cmdNewStk As System.Windows.Forms.Button
    Public WithEvents FrmStock As System.Windows.Forms.GroupBox
    Public WithEvents MskPrice As GXNumeric.GNumeric
    Public WithEvents chkStock As System.Windows.Forms.CheckBox
    Public WithEvents picPaper As System.Windows.Forms.PictureBox
    Public WithEvents mskCode As GXMask.GMask
    Public WithEvents lblCodeValue As System.Windows.Forms.Label
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents fraId As System.Windows.Forms.GroupBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents mskLabel As GXMask.GMask
    Public WithEvents lblLabel As System.Windows.Forms.Label
    Public WithEvents lblQte As System.Windows.Forms.Label
    Public WithEvents lblCompanyCodeValue As System.Windows.Forms.Label
    Public WithEvents lblCompanyCode As System.Windows.Forms.Label
    Friend WithEvents TDBStock As C1.Win.C1TrueDBGrid.C1TrueDBGrid
#End Region
End Class

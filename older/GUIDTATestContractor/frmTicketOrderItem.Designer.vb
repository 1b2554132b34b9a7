<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTicketOrderItem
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTicketOrderItem))
        Me.dtpValidFrom = New System.Windows.Forms.DateTimePicker
        Me.cmbProduct = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.cmbConsumerCategory = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbPriceCategory = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.gboxDataCarrier = New System.Windows.Forms.GroupBox
        Me.pnlDataCarrier = New DataCarrierPanel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.optWithoutDataCarrier = New System.Windows.Forms.RadioButton
        Me.optWithDataCarrier = New System.Windows.Forms.RadioButton
        Me.gboxValidFrom = New System.Windows.Forms.GroupBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.optWithDepotTicket = New System.Windows.Forms.RadioButton
        Me.optWithoutDepotTicket = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.numPrice = New System.Windows.Forms.NumericUpDown
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.lstAdditionnalProducts = New System.Windows.Forms.ListBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.mskTicketnum = New System.Windows.Forms.MaskedTextBox
        Me.lblTicketNum = New System.Windows.Forms.Label
        Me.mskCDKnum = New System.Windows.Forms.MaskedTextBox
        Me.LblCdkNr = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.numQuantity = New System.Windows.Forms.NumericUpDown
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.gboxDataCarrier.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gboxValidFrom.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numPrice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.numQuantity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel2.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dtpValidFrom
        '
        Me.dtpValidFrom.Location = New System.Drawing.Point(259, 14)
        Me.dtpValidFrom.Name = "dtpValidFrom"
        Me.dtpValidFrom.Size = New System.Drawing.Size(184, 20)
        Me.dtpValidFrom.TabIndex = 1
        '
        'cmbProduct
        '
        Me.cmbProduct.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProduct.FormattingEnabled = True
        Me.cmbProduct.Location = New System.Drawing.Point(115, 3)
        Me.cmbProduct.Name = "cmbProduct"
        Me.cmbProduct.Size = New System.Drawing.Size(331, 21)
        Me.cmbProduct.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label7.ImageIndex = 6
        Me.Label7.Location = New System.Drawing.Point(3, -1)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 27)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Product:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbConsumerCategory
        '
        Me.cmbConsumerCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbConsumerCategory.FormattingEnabled = True
        Me.cmbConsumerCategory.Location = New System.Drawing.Point(115, 30)
        Me.cmbConsumerCategory.Name = "cmbConsumerCategory"
        Me.cmbConsumerCategory.Size = New System.Drawing.Size(331, 21)
        Me.cmbConsumerCategory.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(3, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(106, 15)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Consumer category:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbPriceCategory
        '
        Me.cmbPriceCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPriceCategory.FormattingEnabled = True
        Me.cmbPriceCategory.Location = New System.Drawing.Point(115, 57)
        Me.cmbPriceCategory.Name = "cmbPriceCategory"
        Me.cmbPriceCategory.Size = New System.Drawing.Size(331, 21)
        Me.cmbPriceCategory.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(3, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 17)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Price category:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'gboxDataCarrier
        '
        Me.gboxDataCarrier.Controls.Add(Me.pnlDataCarrier)
        Me.gboxDataCarrier.Controls.Add(Me.PictureBox1)
        Me.gboxDataCarrier.Controls.Add(Me.optWithoutDataCarrier)
        Me.gboxDataCarrier.Controls.Add(Me.optWithDataCarrier)
        Me.gboxDataCarrier.Location = New System.Drawing.Point(3, 157)
        Me.gboxDataCarrier.Name = "gboxDataCarrier"
        Me.gboxDataCarrier.Size = New System.Drawing.Size(452, 62)
        Me.gboxDataCarrier.TabIndex = 0
        Me.gboxDataCarrier.TabStop = False
        Me.gboxDataCarrier.Text = "DataCarrier"
        Me.gboxDataCarrier.UseCompatibleTextRendering = True
        '
        'pnlDataCarrier
        '
        Me.pnlDataCarrier.Location = New System.Drawing.Point(259, 14)
        Me.pnlDataCarrier.Name = "pnlDataCarrier"
        Me.pnlDataCarrier.Size = New System.Drawing.Size(185, 22)
        Me.pnlDataCarrier.TabIndex = 1
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 19)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(31, 26)
        Me.PictureBox1.TabIndex = 12
        Me.PictureBox1.TabStop = False
        '
        'optWithoutDataCarrier
        '
        Me.optWithoutDataCarrier.AutoSize = True
        Me.optWithoutDataCarrier.Location = New System.Drawing.Point(112, 37)
        Me.optWithoutDataCarrier.Name = "optWithoutDataCarrier"
        Me.optWithoutDataCarrier.Size = New System.Drawing.Size(118, 17)
        Me.optWithoutDataCarrier.TabIndex = 2
        Me.optWithoutDataCarrier.Text = "Without DataCarrier"
        Me.optWithoutDataCarrier.UseVisualStyleBackColor = True
        '
        'optWithDataCarrier
        '
        Me.optWithDataCarrier.AutoSize = True
        Me.optWithDataCarrier.Checked = True
        Me.optWithDataCarrier.Location = New System.Drawing.Point(112, 14)
        Me.optWithDataCarrier.Name = "optWithDataCarrier"
        Me.optWithDataCarrier.Size = New System.Drawing.Size(81, 17)
        Me.optWithDataCarrier.TabIndex = 0
        Me.optWithDataCarrier.TabStop = True
        Me.optWithDataCarrier.Text = "DataCarrier:"
        Me.optWithDataCarrier.UseVisualStyleBackColor = True
        '
        'gboxValidFrom
        '
        Me.gboxValidFrom.Controls.Add(Me.PictureBox2)
        Me.gboxValidFrom.Controls.Add(Me.optWithDepotTicket)
        Me.gboxValidFrom.Controls.Add(Me.optWithoutDepotTicket)
        Me.gboxValidFrom.Controls.Add(Me.dtpValidFrom)
        Me.gboxValidFrom.Location = New System.Drawing.Point(3, 225)
        Me.gboxValidFrom.Name = "gboxValidFrom"
        Me.gboxValidFrom.Size = New System.Drawing.Size(452, 58)
        Me.gboxValidFrom.TabIndex = 1
        Me.gboxValidFrom.TabStop = False
        Me.gboxValidFrom.Text = "Validity start date"
        Me.gboxValidFrom.UseCompatibleTextRendering = True
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(9, 19)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(31, 26)
        Me.PictureBox2.TabIndex = 12
        Me.PictureBox2.TabStop = False
        '
        'optWithDepotTicket
        '
        Me.optWithDepotTicket.AutoSize = True
        Me.optWithDepotTicket.Location = New System.Drawing.Point(109, 37)
        Me.optWithDepotTicket.Name = "optWithDepotTicket"
        Me.optWithDepotTicket.Size = New System.Drawing.Size(83, 17)
        Me.optWithDepotTicket.TabIndex = 2
        Me.optWithDepotTicket.Text = "Depot ticket"
        Me.optWithDepotTicket.UseVisualStyleBackColor = True
        '
        'optWithoutDepotTicket
        '
        Me.optWithoutDepotTicket.AutoSize = True
        Me.optWithoutDepotTicket.Checked = True
        Me.optWithoutDepotTicket.Location = New System.Drawing.Point(109, 14)
        Me.optWithoutDepotTicket.Name = "optWithoutDepotTicket"
        Me.optWithoutDepotTicket.Size = New System.Drawing.Size(74, 17)
        Me.optWithoutDepotTicket.TabIndex = 0
        Me.optWithoutDepotTicket.TabStop = True
        Me.optWithoutDepotTicket.Text = "Valid from:"
        Me.optWithoutDepotTicket.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(3, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 18)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Price:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'numPrice
        '
        Me.numPrice.DecimalPlaces = 2
        Me.numPrice.Increment = New Decimal(New Integer() {10, 0, 0, 131072})
        Me.numPrice.Location = New System.Drawing.Point(115, 84)
        Me.numPrice.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numPrice.Name = "numPrice"
        Me.numPrice.Size = New System.Drawing.Size(135, 20)
        Me.numPrice.TabIndex = 7
        Me.numPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdEdit)
        Me.GroupBox1.Controls.Add(Me.cmdDelete)
        Me.GroupBox1.Controls.Add(Me.cmdAdd)
        Me.GroupBox1.Controls.Add(Me.PictureBox3)
        Me.GroupBox1.Controls.Add(Me.lstAdditionnalProducts)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 289)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(452, 124)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Additionnal products"
        '
        'cmdEdit
        '
        Me.cmdEdit.Location = New System.Drawing.Point(361, 52)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(85, 27)
        Me.cmdEdit.TabIndex = 2
        Me.cmdEdit.Text = "Open"
        Me.cmdEdit.UseCompatibleTextRendering = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(361, 87)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(85, 27)
        Me.cmdDelete.TabIndex = 3
        Me.cmdDelete.Text = "Delete"
        Me.cmdDelete.UseCompatibleTextRendering = True
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(361, 19)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(85, 27)
        Me.cmdAdd.TabIndex = 1
        Me.cmdAdd.Text = "Add"
        Me.cmdAdd.UseCompatibleTextRendering = True
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(12, 19)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(31, 26)
        Me.PictureBox3.TabIndex = 12
        Me.PictureBox3.TabStop = False
        '
        'lstAdditionnalProducts
        '
        Me.lstAdditionnalProducts.FormattingEnabled = True
        Me.lstAdditionnalProducts.Location = New System.Drawing.Point(112, 19)
        Me.lstAdditionnalProducts.Name = "lstAdditionnalProducts"
        Me.lstAdditionnalProducts.Size = New System.Drawing.Size(232, 95)
        Me.lstAdditionnalProducts.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.mskTicketnum)
        Me.Panel1.Controls.Add(Me.lblTicketNum)
        Me.Panel1.Controls.Add(Me.mskCDKnum)
        Me.Panel1.Controls.Add(Me.LblCdkNr)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.numQuantity)
        Me.Panel1.Controls.Add(Me.numPrice)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.cmbConsumerCategory)
        Me.Panel1.Controls.Add(Me.cmbPriceCategory)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.cmbProduct)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(458, 148)
        Me.Panel1.TabIndex = 14
        '
        'mskTicketnum
        '
        Me.mskTicketnum.Location = New System.Drawing.Point(390, 116)
        Me.mskTicketnum.Mask = "000000"
        Me.mskTicketnum.Name = "mskTicketnum"
        Me.mskTicketnum.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.mskTicketnum.Size = New System.Drawing.Size(53, 20)
        Me.mskTicketnum.TabIndex = 13
        Me.mskTicketnum.Text = "50000"
        Me.mskTicketnum.ValidatingType = GetType(Integer)
        '
        'lblTicketNum
        '
        Me.lblTicketNum.Location = New System.Drawing.Point(256, 116)
        Me.lblTicketNum.Name = "lblTicketNum"
        Me.lblTicketNum.Size = New System.Drawing.Size(104, 18)
        Me.lblTicketNum.TabIndex = 12
        Me.lblTicketNum.Text = "Ticket Number:"
        Me.lblTicketNum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mskCDKnum
        '
        Me.mskCDKnum.Location = New System.Drawing.Point(115, 116)
        Me.mskCDKnum.Mask = "00"
        Me.mskCDKnum.Name = "mskCDKnum"
        Me.mskCDKnum.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.mskCDKnum.Size = New System.Drawing.Size(26, 20)
        Me.mskCDKnum.TabIndex = 11
        Me.mskCDKnum.Text = "63"
        Me.mskCDKnum.ValidatingType = GetType(Integer)
        '
        'LblCdkNr
        '
        Me.LblCdkNr.Location = New System.Drawing.Point(3, 118)
        Me.LblCdkNr.Name = "LblCdkNr"
        Me.LblCdkNr.Size = New System.Drawing.Size(104, 18)
        Me.LblCdkNr.TabIndex = 10
        Me.LblCdkNr.Text = "Cash Desk Number:"
        Me.LblCdkNr.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(256, 84)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 18)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Quantity:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'numQuantity
        '
        Me.numQuantity.Location = New System.Drawing.Point(316, 84)
        Me.numQuantity.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.numQuantity.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me.numQuantity.Name = "numQuantity"
        Me.numQuantity.Size = New System.Drawing.Size(127, 20)
        Me.numQuantity.TabIndex = 9
        Me.numQuantity.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numQuantity.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.Controls.Add(Me.Panel1)
        Me.FlowLayoutPanel2.Controls.Add(Me.gboxDataCarrier)
        Me.FlowLayoutPanel2.Controls.Add(Me.gboxValidFrom)
        Me.FlowLayoutPanel2.Controls.Add(Me.GroupBox1)
        Me.FlowLayoutPanel2.Controls.Add(Me.FlowLayoutPanel1)
        Me.FlowLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(460, 468)
        Me.FlowLayoutPanel2.TabIndex = 0
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdCancel)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdOK)
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(3, 419)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(446, 34)
        Me.FlowLayoutPanel1.TabIndex = 15
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(361, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(82, 27)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseCompatibleTextRendering = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(270, 3)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(85, 27)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseCompatibleTextRendering = True
        '
        'frmTicketOrderItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(460, 468)
        Me.Controls.Add(Me.FlowLayoutPanel2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(466, 500)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(466, 500)
        Me.Name = "frmTicketOrderItem"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Product"
        Me.gboxDataCarrier.ResumeLayout(False)
        Me.gboxDataCarrier.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gboxValidFrom.ResumeLayout(False)
        Me.gboxValidFrom.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numPrice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.numQuantity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel2.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dtpValidFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmbProduct As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmbConsumerCategory As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbPriceCategory As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents gboxDataCarrier As System.Windows.Forms.GroupBox
    Friend WithEvents optWithoutDataCarrier As System.Windows.Forms.RadioButton
    Friend WithEvents optWithDataCarrier As System.Windows.Forms.RadioButton
    Friend WithEvents gboxValidFrom As System.Windows.Forms.GroupBox
    Friend WithEvents optWithDepotTicket As System.Windows.Forms.RadioButton
    Friend WithEvents optWithoutDepotTicket As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents numPrice As System.Windows.Forms.NumericUpDown
    Friend WithEvents pnlDataCarrier As DataCarrierPanel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents lstAdditionnalProducts As System.Windows.Forms.ListBox
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents FlowLayoutPanel2 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents numQuantity As System.Windows.Forms.NumericUpDown
    Friend WithEvents LblCdkNr As System.Windows.Forms.Label
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents mskTicketnum As System.Windows.Forms.MaskedTextBox
    Friend WithEvents lblTicketNum As System.Windows.Forms.Label
    Friend WithEvents mskCDKnum As System.Windows.Forms.MaskedTextBox
End Class

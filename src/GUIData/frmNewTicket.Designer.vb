<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewTicket
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents mskMinUnit As Global.GXMask.GMask
    Public WithEvents picTicket As System.Windows.Forms.PictureBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents GComboUnit As Global.GXComboBox.GComboBox
    Public WithEvents GComboCustomer As Global.GXComboBox.GComboBox
    Public WithEvents GComboProduct As Global.GXComboBox.GComboBox
    Public WithEvents lblProductType As System.Windows.Forms.Label
    Public WithEvents lblCustomerType As System.Windows.Forms.Label
    Public WithEvents lblUnit As System.Windows.Forms.Label
    Public WithEvents lblMinUnit As System.Windows.Forms.Label
    ' NOTE: The following procedure is required by the Windows Form Designer

    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewTicket))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.mskMinUnit = New GXMask.GMask()
        Me.picTicket = New System.Windows.Forms.PictureBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GComboUnit = New GXComboBox.GComboBox()
        Me.GComboCustomer = New GXComboBox.GComboBox()
        Me.GComboProduct = New GXComboBox.GComboBox()
        Me.lblProductType = New System.Windows.Forms.Label()
        Me.lblCustomerType = New System.Windows.Forms.Label()
        Me.lblUnit = New System.Windows.Forms.Label()
        Me.lblMinUnit = New System.Windows.Forms.Label()
        CType(Me.mskMinUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTicket, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboCustomer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GComboProduct, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mskMinUnit
        '
        Me.mskMinUnit.BackColor = System.Drawing.SystemColors.Window
        Me.mskMinUnit.BorderStyle = CShort(1)
        Me.mskMinUnit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskMinUnit.FontBold = False
        Me.mskMinUnit.FontSize = CShort(10)
        Me.mskMinUnit.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.mskMinUnit.GEnabled = True
        Me.mskMinUnit.Location = New System.Drawing.Point(163, 162)
        Me.mskMinUnit.Mask = "99"
        Me.mskMinUnit.MaxLength = CShort(3)
        Me.mskMinUnit.Name = "mskMinUnit"
        Me.mskMinUnit.PasswordChar = Nothing
        Me.mskMinUnit.PromptInclude = False
        Me.mskMinUnit.Size = New System.Drawing.Size(34, 23)
        Me.mskMinUnit.TabIndex = 7
        Me.mskMinUnit.UpperLower = True
        '
        'picTicket
        '
        Me.picTicket.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picTicket.Cursor = System.Windows.Forms.Cursors.Default
        Me.picTicket.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picTicket.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picTicket.Image = CType(resources.GetObject("picTicket.Image"), System.Drawing.Image)
        Me.picTicket.Location = New System.Drawing.Point(838, 6)
        Me.picTicket.Name = "picTicket"
        Me.picTicket.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picTicket.Size = New System.Drawing.Size(32, 32)
        Me.picTicket.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picTicket.TabIndex = 10
        Me.picTicket.TabStop = False
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(704, 523)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "cmdOK"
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
        Me.cmdCancel.Location = New System.Drawing.Point(790, 523)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GComboUnit
        '
        Me.GComboUnit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboUnit.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboUnit.FontSize = CShort(10)
        Me.GComboUnit.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GComboUnit.GEnabled = True
        Me.GComboUnit.Location = New System.Drawing.Point(163, 124)
        Me.GComboUnit.Mask = "A"
        Me.GComboUnit.MaxLength = CType(0, Short)
        Me.GComboUnit.Name = "GComboUnit"
        Me.GComboUnit.SelectedIndex = -1
        Me.GComboUnit.SelectedItem = Nothing
        Me.GComboUnit.Size = New System.Drawing.Size(707, 24)
        Me.GComboUnit.TabIndex = 5
        Me.GComboUnit.Tabul = False
        Me.GComboUnit.TextProportion = 0.15R
        Me.GComboUnit.UpperLower = False
        Me.GComboUnit.VisibleText = True
        '
        'GComboCustomer
        '
        Me.GComboCustomer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboCustomer.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboCustomer.FontSize = CShort(10)
        Me.GComboCustomer.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GComboCustomer.GEnabled = True
        Me.GComboCustomer.Location = New System.Drawing.Point(163, 86)
        Me.GComboCustomer.Mask = "A"
        Me.GComboCustomer.MaxLength = CType(0, Short)
        Me.GComboCustomer.Name = "GComboCustomer"
        Me.GComboCustomer.SelectedIndex = -1
        Me.GComboCustomer.SelectedItem = Nothing
        Me.GComboCustomer.Size = New System.Drawing.Size(707, 24)
        Me.GComboCustomer.TabIndex = 3
        Me.GComboCustomer.Tabul = False
        Me.GComboCustomer.TextProportion = 0.15R
        Me.GComboCustomer.UpperLower = False
        Me.GComboCustomer.VisibleText = True
        '
        'GComboProduct
        '
        Me.GComboProduct.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GComboProduct.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GComboProduct.FontSize = CShort(10)
        Me.GComboProduct.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GComboProduct.GEnabled = True
        Me.GComboProduct.Location = New System.Drawing.Point(163, 48)
        Me.GComboProduct.Mask = "A"
        Me.GComboProduct.MaxLength = CType(0, Short)
        Me.GComboProduct.Name = "GComboProduct"
        Me.GComboProduct.SelectedIndex = -1
        Me.GComboProduct.SelectedItem = Nothing
        Me.GComboProduct.Size = New System.Drawing.Size(707, 24)
        Me.GComboProduct.TabIndex = 1
        Me.GComboProduct.Tabul = False
        Me.GComboProduct.TextProportion = 0.15R
        Me.GComboProduct.UpperLower = False
        Me.GComboProduct.VisibleText = True
        '
        'lblProductType
        '
        Me.lblProductType.AutoSize = True
        Me.lblProductType.BackColor = System.Drawing.SystemColors.Control
        Me.lblProductType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProductType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProductType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProductType.Location = New System.Drawing.Point(13, 52)
        Me.lblProductType.Name = "lblProductType"
        Me.lblProductType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProductType.Size = New System.Drawing.Size(134, 16)
        Me.lblProductType.TabIndex = 0
        Me.lblProductType.Text = "Catégorie de &produit :"
        '
        'lblCustomerType
        '
        Me.lblCustomerType.AutoSize = True
        Me.lblCustomerType.BackColor = System.Drawing.SystemColors.Control
        Me.lblCustomerType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCustomerType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCustomerType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCustomerType.Location = New System.Drawing.Point(13, 90)
        Me.lblCustomerType.Name = "lblCustomerType"
        Me.lblCustomerType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCustomerType.Size = New System.Drawing.Size(141, 16)
        Me.lblCustomerType.TabIndex = 2
        Me.lblCustomerType.Text = "Catégorie de &clientèle :"
        '
        'lblUnit
        '
        Me.lblUnit.AutoSize = True
        Me.lblUnit.BackColor = System.Drawing.SystemColors.Control
        Me.lblUnit.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUnit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUnit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUnit.Location = New System.Drawing.Point(13, 128)
        Me.lblUnit.Name = "lblUnit"
        Me.lblUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUnit.Size = New System.Drawing.Size(94, 16)
        Me.lblUnit.TabIndex = 4
        Me.lblUnit.Text = "&Unité d'usage :"
        '
        'lblMinUnit
        '
        Me.lblMinUnit.AutoSize = True
        Me.lblMinUnit.BackColor = System.Drawing.SystemColors.Control
        Me.lblMinUnit.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMinUnit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMinUnit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMinUnit.Location = New System.Drawing.Point(13, 165)
        Me.lblMinUnit.Name = "lblMinUnit"
        Me.lblMinUnit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMinUnit.Size = New System.Drawing.Size(81, 16)
        Me.lblMinUnit.TabIndex = 6
        Me.lblMinUnit.Text = "Usage &min. :"
        '
        'frmNewTicket
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(884, 562)
        Me.Controls.Add(Me.mskMinUnit)
        Me.Controls.Add(Me.picTicket)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.GComboUnit)
        Me.Controls.Add(Me.GComboCustomer)
        Me.Controls.Add(Me.GComboProduct)
        Me.Controls.Add(Me.lblProductType)
        Me.Controls.Add(Me.lblCustomerType)
        Me.Controls.Add(Me.lblUnit)
        Me.Controls.Add(Me.lblMinUnit)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(900, 600)
        Me.Name = "frmNewTicket"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "frmNewTicket"
        CType(Me.mskMinUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTicket, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboUnit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboCustomer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GComboProduct, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

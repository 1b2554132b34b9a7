<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepreur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfigurationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.QuitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.MyListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Button_getproductcatalog = New System.Windows.Forms.Button()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.ListView_OnlineStatus = New System.Windows.Forms.ListView()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Button_checkOnline = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.chkTicketContact = New System.Windows.Forms.CheckBox()
        Me.chkOrderContact = New System.Windows.Forms.CheckBox()
        Me.chkWaitingQueue = New System.Windows.Forms.CheckBox()
        Me.Msk_ConfNum = New System.Windows.Forms.MaskedTextBox()
        Me.lblConfNum = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.dtpOrderDate = New System.Windows.Forms.DateTimePicker()
        Me.lblOrderDate = New System.Windows.Forms.Label()
        Me.TreeViewOrder = New System.Windows.Forms.TreeView()
        Me.TextBox_sellerId = New System.Windows.Forms.TextBox()
        Me.TextBox_paymentCode = New System.Windows.Forms.TextBox()
        Me.Button_OpenOrder = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Button_BookOrder = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBox_voucherNumber = New System.Windows.Forms.TextBox()
        Me.Button_saveBasket = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Button_RemoveOrder = New System.Windows.Forms.Button()
        Me.Button_loadBasket = New System.Windows.Forms.Button()
        Me.Button_AddOrder = New System.Windows.Forms.Button()
        Me.Contact = New System.Windows.Forms.TabPage()
        Me.GenderChoiceF = New System.Windows.Forms.RadioButton()
        Me.GenderChoiceM = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblBirthDate = New System.Windows.Forms.Label()
        Me.lblFirstName = New System.Windows.Forms.Label()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.birthDatePicker = New System.Windows.Forms.DateTimePicker()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lblDatacarrier = New System.Windows.Forms.Label()
        Me.cmdUnblockIdentification = New System.Windows.Forms.Button()
        Me.pnlDataCarrier = New GUIDTATestContractor.DataCarrierPanel()
        Me.cmdBlockIdentification = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TextBox_log = New System.Windows.Forms.TextBox()
        Me.lblCloseLog = New System.Windows.Forms.Label()
        Me.lstLogTitle = New System.Windows.Forms.ListBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel_urlWS = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel_clientID = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.MenuStrip.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.Contact.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip
        '
        Me.MenuStrip.BackColor = System.Drawing.SystemColors.Control
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ViewToolStripMenuItem})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MenuStrip.Size = New System.Drawing.Size(904, 24)
        Me.MenuStrip.TabIndex = 0
        Me.MenuStrip.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConfigurationToolStripMenuItem, Me.ToolStripSeparator1, Me.QuitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(62, 20)
        Me.FileToolStripMenuItem.Text = "Test DTA"
        '
        'ConfigurationToolStripMenuItem
        '
        Me.ConfigurationToolStripMenuItem.Name = "ConfigurationToolStripMenuItem"
        Me.ConfigurationToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.ConfigurationToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.ConfigurationToolStripMenuItem.Text = "Configuration"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(187, 6)
        '
        'QuitToolStripMenuItem
        '
        Me.QuitToolStripMenuItem.Name = "QuitToolStripMenuItem"
        Me.QuitToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.QuitToolStripMenuItem.Text = "Quit"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowLogToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(57, 20)
        Me.ViewToolStripMenuItem.Text = "Display"
        '
        'ShowLogToolStripMenuItem
        '
        Me.ShowLogToolStripMenuItem.Checked = True
        Me.ShowLogToolStripMenuItem.CheckOnClick = True
        Me.ShowLogToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowLogToolStripMenuItem.Name = "ShowLogToolStripMenuItem"
        Me.ShowLogToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.ShowLogToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.ShowLogToolStripMenuItem.Text = "Show log"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "")
        Me.ImageList1.Images.SetKeyName(9, "")
        Me.ImageList1.Images.SetKeyName(10, "delete.png")
        Me.ImageList1.Images.SetKeyName(11, "check.png")
        Me.ImageList1.Images.SetKeyName(12, "help2.png")
        Me.ImageList1.Images.SetKeyName(13, "")
        Me.ImageList1.Images.SetKeyName(14, "")
        Me.ImageList1.Images.SetKeyName(15, "")
        Me.ImageList1.Images.SetKeyName(16, "")
        Me.ImageList1.Images.SetKeyName(17, "")
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.Contact)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.ImageList = Me.ImageList2
        Me.TabControl1.ItemSize = New System.Drawing.Size(90, 22)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(10)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(884, 389)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.MyListView)
        Me.TabPage1.Controls.Add(Me.Button_getproductcatalog)
        Me.TabPage1.ImageIndex = 3
        Me.TabPage1.Location = New System.Drawing.Point(4, 26)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(876, 359)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Catalog"
        '
        'MyListView
        '
        Me.MyListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MyListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader9, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.MyListView.FullRowSelect = True
        Me.MyListView.GridLines = True
        Me.MyListView.HideSelection = False
        Me.MyListView.Location = New System.Drawing.Point(6, 6)
        Me.MyListView.Name = "MyListView"
        Me.MyListView.Size = New System.Drawing.Size(864, 303)
        Me.MyListView.TabIndex = 6
        Me.MyListView.UseCompatibleStateImageBehavior = False
        Me.MyListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 198
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Type"
        Me.ColumnHeader9.Width = 120
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Id"
        Me.ColumnHeader2.Width = 120
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Additionnal only"
        Me.ColumnHeader3.Width = 251
        '
        'Button_getproductcatalog
        '
        Me.Button_getproductcatalog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_getproductcatalog.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button_getproductcatalog.ImageIndex = 7
        Me.Button_getproductcatalog.ImageList = Me.ImageList1
        Me.Button_getproductcatalog.Location = New System.Drawing.Point(726, 316)
        Me.Button_getproductcatalog.Name = "Button_getproductcatalog"
        Me.Button_getproductcatalog.Size = New System.Drawing.Size(144, 34)
        Me.Button_getproductcatalog.TabIndex = 0
        Me.Button_getproductcatalog.Text = "Get Catalog"
        Me.Button_getproductcatalog.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage4.Controls.Add(Me.ListView_OnlineStatus)
        Me.TabPage4.Controls.Add(Me.Label11)
        Me.TabPage4.Controls.Add(Me.Button_checkOnline)
        Me.TabPage4.Controls.Add(Me.Label9)
        Me.TabPage4.Controls.Add(Me.Label10)
        Me.TabPage4.ImageIndex = 5
        Me.TabPage4.Location = New System.Drawing.Point(4, 26)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(876, 359)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Access locations"
        '
        'ListView_OnlineStatus
        '
        Me.ListView_OnlineStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView_OnlineStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView_OnlineStatus.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView_OnlineStatus.HideSelection = False
        Me.ListView_OnlineStatus.LargeImageList = Me.ImageList1
        Me.ListView_OnlineStatus.Location = New System.Drawing.Point(3, 3)
        Me.ListView_OnlineStatus.Name = "ListView_OnlineStatus"
        Me.ListView_OnlineStatus.Size = New System.Drawing.Size(867, 315)
        Me.ListView_OnlineStatus.SmallImageList = Me.ImageList2
        Me.ListView_OnlineStatus.TabIndex = 2
        Me.ListView_OnlineStatus.UseCompatibleStateImageBehavior = False
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "check.png")
        Me.ImageList2.Images.SetKeyName(1, "delete.png")
        Me.ImageList2.Images.SetKeyName(2, "help2.png")
        Me.ImageList2.Images.SetKeyName(3, "address_book2.png")
        Me.ImageList2.Images.SetKeyName(4, "shoppingbasket.png")
        Me.ImageList2.Images.SetKeyName(5, "trafficlight_on.png")
        Me.ImageList2.Images.SetKeyName(6, "id_card_view.png")
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label11.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label11.ImageIndex = 2
        Me.Label11.ImageList = Me.ImageList2
        Me.Label11.Location = New System.Drawing.Point(176, 333)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(78, 25)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "Unknown:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button_checkOnline
        '
        Me.Button_checkOnline.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_checkOnline.Enabled = False
        Me.Button_checkOnline.Image = CType(resources.GetObject("Button_checkOnline.Image"), System.Drawing.Image)
        Me.Button_checkOnline.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button_checkOnline.Location = New System.Drawing.Point(732, 324)
        Me.Button_checkOnline.Name = "Button_checkOnline"
        Me.Button_checkOnline.Size = New System.Drawing.Size(138, 34)
        Me.Button_checkOnline.TabIndex = 1
        Me.Button_checkOnline.Text = "Check status"
        Me.Button_checkOnline.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label9.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label9.ImageIndex = 0
        Me.Label9.ImageList = Me.ImageList2
        Me.Label9.Location = New System.Drawing.Point(92, 333)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(59, 22)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Online:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label10.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label10.ImageIndex = 1
        Me.Label10.ImageList = Me.ImageList2
        Me.Label10.Location = New System.Drawing.Point(6, 333)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(61, 21)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "Offline:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.ImageIndex = 4
        Me.TabPage3.Location = New System.Drawing.Point(4, 26)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(876, 359)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Order"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chkTicketContact)
        Me.GroupBox4.Controls.Add(Me.chkOrderContact)
        Me.GroupBox4.Controls.Add(Me.chkWaitingQueue)
        Me.GroupBox4.Controls.Add(Me.Msk_ConfNum)
        Me.GroupBox4.Controls.Add(Me.lblConfNum)
        Me.GroupBox4.Controls.Add(Me.cmdCancel)
        Me.GroupBox4.Controls.Add(Me.dtpOrderDate)
        Me.GroupBox4.Controls.Add(Me.lblOrderDate)
        Me.GroupBox4.Controls.Add(Me.TreeViewOrder)
        Me.GroupBox4.Controls.Add(Me.TextBox_sellerId)
        Me.GroupBox4.Controls.Add(Me.TextBox_paymentCode)
        Me.GroupBox4.Controls.Add(Me.Button_OpenOrder)
        Me.GroupBox4.Controls.Add(Me.Label14)
        Me.GroupBox4.Controls.Add(Me.Button_BookOrder)
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Controls.Add(Me.TextBox_voucherNumber)
        Me.GroupBox4.Controls.Add(Me.Button_saveBasket)
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Controls.Add(Me.Button_RemoveOrder)
        Me.GroupBox4.Controls.Add(Me.Button_loadBasket)
        Me.GroupBox4.Controls.Add(Me.Button_AddOrder)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox4.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(870, 353)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Order"
        '
        'chkTicketContact
        '
        Me.chkTicketContact.AutoSize = True
        Me.chkTicketContact.Location = New System.Drawing.Point(355, 97)
        Me.chkTicketContact.Name = "chkTicketContact"
        Me.chkTicketContact.Size = New System.Drawing.Size(130, 17)
        Me.chkTicketContact.TabIndex = 21
        Me.chkTicketContact.Text = "Contact sur les tickets"
        Me.chkTicketContact.UseVisualStyleBackColor = True
        '
        'chkOrderContact
        '
        Me.chkOrderContact.AutoSize = True
        Me.chkOrderContact.Location = New System.Drawing.Point(15, 97)
        Me.chkOrderContact.Name = "chkOrderContact"
        Me.chkOrderContact.Size = New System.Drawing.Size(146, 17)
        Me.chkOrderContact.TabIndex = 20
        Me.chkOrderContact.Text = "Contact sur la commande"
        Me.chkOrderContact.UseVisualStyleBackColor = True
        '
        'chkWaitingQueue
        '
        Me.chkWaitingQueue.AutoSize = True
        Me.chkWaitingQueue.Location = New System.Drawing.Point(15, 74)
        Me.chkWaitingQueue.Name = "chkWaitingQueue"
        Me.chkWaitingQueue.Size = New System.Drawing.Size(152, 17)
        Me.chkWaitingQueue.TabIndex = 19
        Me.chkWaitingQueue.Text = "Commande ""File d'attente"""
        Me.chkWaitingQueue.UseVisualStyleBackColor = True
        '
        'Msk_ConfNum
        '
        Me.Msk_ConfNum.Location = New System.Drawing.Point(512, 71)
        Me.Msk_ConfNum.Mask = ">AAAAAAAA"
        Me.Msk_ConfNum.Name = "Msk_ConfNum"
        Me.Msk_ConfNum.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.Msk_ConfNum.Size = New System.Drawing.Size(199, 20)
        Me.Msk_ConfNum.TabIndex = 18
        '
        'lblConfNum
        '
        Me.lblConfNum.Location = New System.Drawing.Point(351, 71)
        Me.lblConfNum.Name = "lblConfNum"
        Me.lblConfNum.Size = New System.Drawing.Size(142, 20)
        Me.lblConfNum.TabIndex = 16
        Me.lblConfNum.Text = "Confirmation Number:"
        Me.lblConfNum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Image = CType(resources.GetObject("cmdCancel.Image"), System.Drawing.Image)
        Me.cmdCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCancel.Location = New System.Drawing.Point(597, 313)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(130, 34)
        Me.cmdCancel.TabIndex = 14
        Me.cmdCancel.Text = "Cancel Item"
        Me.cmdCancel.UseCompatibleTextRendering = True
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'dtpOrderDate
        '
        Me.dtpOrderDate.Location = New System.Drawing.Point(111, 18)
        Me.dtpOrderDate.Name = "dtpOrderDate"
        Me.dtpOrderDate.Size = New System.Drawing.Size(200, 20)
        Me.dtpOrderDate.TabIndex = 1
        '
        'lblOrderDate
        '
        Me.lblOrderDate.Location = New System.Drawing.Point(12, 19)
        Me.lblOrderDate.Name = "lblOrderDate"
        Me.lblOrderDate.Size = New System.Drawing.Size(142, 20)
        Me.lblOrderDate.TabIndex = 0
        Me.lblOrderDate.Text = "Order date:"
        Me.lblOrderDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TreeViewOrder
        '
        Me.TreeViewOrder.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeViewOrder.ImageIndex = 2
        Me.TreeViewOrder.ImageList = Me.ImageList2
        Me.TreeViewOrder.Location = New System.Drawing.Point(8, 126)
        Me.TreeViewOrder.Name = "TreeViewOrder"
        Me.TreeViewOrder.SelectedImageIndex = 0
        Me.TreeViewOrder.Size = New System.Drawing.Size(854, 181)
        Me.TreeViewOrder.TabIndex = 8
        '
        'TextBox_sellerId
        '
        Me.TextBox_sellerId.Enabled = False
        Me.TextBox_sellerId.Location = New System.Drawing.Point(111, 46)
        Me.TextBox_sellerId.Name = "TextBox_sellerId"
        Me.TextBox_sellerId.Size = New System.Drawing.Size(199, 20)
        Me.TextBox_sellerId.TabIndex = 3
        Me.TextBox_sellerId.Text = "TEST_TORVOZO"
        '
        'TextBox_paymentCode
        '
        Me.TextBox_paymentCode.Location = New System.Drawing.Point(512, 46)
        Me.TextBox_paymentCode.Name = "TextBox_paymentCode"
        Me.TextBox_paymentCode.Size = New System.Drawing.Size(200, 20)
        Me.TextBox_paymentCode.TabIndex = 7
        '
        'Button_OpenOrder
        '
        Me.Button_OpenOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_OpenOrder.Enabled = False
        Me.Button_OpenOrder.ImageList = Me.ImageList1
        Me.Button_OpenOrder.Location = New System.Drawing.Point(315, 313)
        Me.Button_OpenOrder.Name = "Button_OpenOrder"
        Me.Button_OpenOrder.Size = New System.Drawing.Size(73, 34)
        Me.Button_OpenOrder.TabIndex = 11
        Me.Button_OpenOrder.Text = "Open"
        Me.Button_OpenOrder.UseCompatibleTextRendering = True
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(352, 23)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(94, 13)
        Me.Label14.TabIndex = 4
        Me.Label14.Text = "Voucher number:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button_BookOrder
        '
        Me.Button_BookOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_BookOrder.Image = CType(resources.GetObject("Button_BookOrder.Image"), System.Drawing.Image)
        Me.Button_BookOrder.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button_BookOrder.Location = New System.Drawing.Point(732, 313)
        Me.Button_BookOrder.Name = "Button_BookOrder"
        Me.Button_BookOrder.Size = New System.Drawing.Size(130, 34)
        Me.Button_BookOrder.TabIndex = 15
        Me.Button_BookOrder.Text = "Book order"
        Me.Button_BookOrder.UseCompatibleTextRendering = True
        Me.Button_BookOrder.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(11, 51)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(94, 13)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "Ticket seller id:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox_voucherNumber
        '
        Me.TextBox_voucherNumber.Location = New System.Drawing.Point(512, 20)
        Me.TextBox_voucherNumber.Name = "TextBox_voucherNumber"
        Me.TextBox_voucherNumber.Size = New System.Drawing.Size(200, 20)
        Me.TextBox_voucherNumber.TabIndex = 5
        '
        'Button_saveBasket
        '
        Me.Button_saveBasket.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_saveBasket.ImageKey = "import1.png"
        Me.Button_saveBasket.Location = New System.Drawing.Point(405, 313)
        Me.Button_saveBasket.Name = "Button_saveBasket"
        Me.Button_saveBasket.Size = New System.Drawing.Size(84, 34)
        Me.Button_saveBasket.TabIndex = 12
        Me.Button_saveBasket.Text = "Save"
        Me.Button_saveBasket.UseCompatibleTextRendering = True
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(352, 45)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(142, 20)
        Me.Label15.TabIndex = 6
        Me.Label15.Text = "Payment transaction code:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button_RemoveOrder
        '
        Me.Button_RemoveOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_RemoveOrder.Enabled = False
        Me.Button_RemoveOrder.ImageList = Me.ImageList1
        Me.Button_RemoveOrder.Location = New System.Drawing.Point(237, 313)
        Me.Button_RemoveOrder.Name = "Button_RemoveOrder"
        Me.Button_RemoveOrder.Size = New System.Drawing.Size(73, 34)
        Me.Button_RemoveOrder.TabIndex = 10
        Me.Button_RemoveOrder.Text = "Delete"
        Me.Button_RemoveOrder.UseCompatibleTextRendering = True
        '
        'Button_loadBasket
        '
        Me.Button_loadBasket.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_loadBasket.ImageKey = "export1.png"
        Me.Button_loadBasket.Location = New System.Drawing.Point(494, 313)
        Me.Button_loadBasket.Name = "Button_loadBasket"
        Me.Button_loadBasket.Size = New System.Drawing.Size(86, 34)
        Me.Button_loadBasket.TabIndex = 13
        Me.Button_loadBasket.Text = "Load"
        Me.Button_loadBasket.UseCompatibleTextRendering = True
        '
        'Button_AddOrder
        '
        Me.Button_AddOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_AddOrder.Location = New System.Drawing.Point(159, 313)
        Me.Button_AddOrder.Name = "Button_AddOrder"
        Me.Button_AddOrder.Size = New System.Drawing.Size(73, 34)
        Me.Button_AddOrder.TabIndex = 9
        Me.Button_AddOrder.Text = "Add"
        Me.Button_AddOrder.UseCompatibleTextRendering = True
        '
        'Contact
        '
        Me.Contact.BackColor = System.Drawing.SystemColors.Control
        Me.Contact.Controls.Add(Me.GenderChoiceF)
        Me.Contact.Controls.Add(Me.GenderChoiceM)
        Me.Contact.Controls.Add(Me.Label1)
        Me.Contact.Controls.Add(Me.lblBirthDate)
        Me.Contact.Controls.Add(Me.lblFirstName)
        Me.Contact.Controls.Add(Me.txtFirstName)
        Me.Contact.Controls.Add(Me.lblName)
        Me.Contact.Controls.Add(Me.txtName)
        Me.Contact.Controls.Add(Me.birthDatePicker)
        Me.Contact.Location = New System.Drawing.Point(4, 26)
        Me.Contact.Name = "Contact"
        Me.Contact.Padding = New System.Windows.Forms.Padding(3)
        Me.Contact.Size = New System.Drawing.Size(876, 359)
        Me.Contact.TabIndex = 4
        Me.Contact.Text = "Contact"
        '
        'GenderChoiceF
        '
        Me.GenderChoiceF.AutoSize = True
        Me.GenderChoiceF.Location = New System.Drawing.Point(230, 112)
        Me.GenderChoiceF.Name = "GenderChoiceF"
        Me.GenderChoiceF.Size = New System.Drawing.Size(59, 17)
        Me.GenderChoiceF.TabIndex = 8
        Me.GenderChoiceF.TabStop = True
        Me.GenderChoiceF.Text = "Femme"
        Me.GenderChoiceF.UseVisualStyleBackColor = True
        '
        'GenderChoiceM
        '
        Me.GenderChoiceM.AutoSize = True
        Me.GenderChoiceM.Checked = True
        Me.GenderChoiceM.Location = New System.Drawing.Point(134, 112)
        Me.GenderChoiceM.Name = "GenderChoiceM"
        Me.GenderChoiceM.Size = New System.Drawing.Size(61, 17)
        Me.GenderChoiceM.TabIndex = 7
        Me.GenderChoiceM.TabStop = True
        Me.GenderChoiceM.Text = "Homme"
        Me.GenderChoiceM.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 114)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Genre"
        '
        'lblBirthDate
        '
        Me.lblBirthDate.AutoSize = True
        Me.lblBirthDate.Location = New System.Drawing.Point(21, 88)
        Me.lblBirthDate.Name = "lblBirthDate"
        Me.lblBirthDate.Size = New System.Drawing.Size(96, 13)
        Me.lblBirthDate.TabIndex = 5
        Me.lblBirthDate.Text = "Date de naissance"
        '
        'lblFirstName
        '
        Me.lblFirstName.AutoSize = True
        Me.lblFirstName.Location = New System.Drawing.Point(21, 59)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.Size = New System.Drawing.Size(43, 13)
        Me.lblFirstName.TabIndex = 4
        Me.lblFirstName.Text = "Prénom"
        '
        'txtFirstName
        '
        Me.txtFirstName.Location = New System.Drawing.Point(134, 56)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(212, 20)
        Me.txtFirstName.TabIndex = 3
        Me.txtFirstName.Text = "France"
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(21, 33)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(29, 13)
        Me.lblName.TabIndex = 2
        Me.lblName.Text = "Nom"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(134, 30)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(212, 20)
        Me.txtName.TabIndex = 1
        Me.txtName.Text = "Torvozo"
        '
        'birthDatePicker
        '
        Me.birthDatePicker.Location = New System.Drawing.Point(134, 82)
        Me.birthDatePicker.MaxDate = New Date(2030, 12, 31, 0, 0, 0, 0)
        Me.birthDatePicker.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.birthDatePicker.Name = "birthDatePicker"
        Me.birthDatePicker.Size = New System.Drawing.Size(200, 20)
        Me.birthDatePicker.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.lblDatacarrier)
        Me.TabPage2.Controls.Add(Me.cmdUnblockIdentification)
        Me.TabPage2.Controls.Add(Me.pnlDataCarrier)
        Me.TabPage2.Controls.Add(Me.cmdBlockIdentification)
        Me.TabPage2.Location = New System.Drawing.Point(4, 26)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(876, 359)
        Me.TabPage2.TabIndex = 5
        Me.TabPage2.Text = "Blocking"
        '
        'lblDatacarrier
        '
        Me.lblDatacarrier.Location = New System.Drawing.Point(40, 37)
        Me.lblDatacarrier.Name = "lblDatacarrier"
        Me.lblDatacarrier.Size = New System.Drawing.Size(78, 18)
        Me.lblDatacarrier.TabIndex = 19
        Me.lblDatacarrier.Text = "Identification:"
        Me.lblDatacarrier.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdUnblockIdentification
        '
        Me.cmdUnblockIdentification.Image = CType(resources.GetObject("cmdUnblockIdentification.Image"), System.Drawing.Image)
        Me.cmdUnblockIdentification.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdUnblockIdentification.Location = New System.Drawing.Point(339, 77)
        Me.cmdUnblockIdentification.Name = "cmdUnblockIdentification"
        Me.cmdUnblockIdentification.Size = New System.Drawing.Size(171, 34)
        Me.cmdUnblockIdentification.TabIndex = 18
        Me.cmdUnblockIdentification.Text = "Unblock Identification"
        Me.cmdUnblockIdentification.UseCompatibleTextRendering = True
        Me.cmdUnblockIdentification.UseVisualStyleBackColor = True
        '
        'pnlDataCarrier
        '
        Me.pnlDataCarrier.Location = New System.Drawing.Point(124, 37)
        Me.pnlDataCarrier.Name = "pnlDataCarrier"
        Me.pnlDataCarrier.Size = New System.Drawing.Size(185, 22)
        Me.pnlDataCarrier.TabIndex = 17
        '
        'cmdBlockIdentification
        '
        Me.cmdBlockIdentification.Image = CType(resources.GetObject("cmdBlockIdentification.Image"), System.Drawing.Image)
        Me.cmdBlockIdentification.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdBlockIdentification.Location = New System.Drawing.Point(339, 37)
        Me.cmdBlockIdentification.Name = "cmdBlockIdentification"
        Me.cmdBlockIdentification.Size = New System.Drawing.Size(171, 34)
        Me.cmdBlockIdentification.TabIndex = 16
        Me.cmdBlockIdentification.Text = "Block Identification"
        Me.cmdBlockIdentification.UseCompatibleTextRendering = True
        Me.cmdBlockIdentification.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Panel1.Controls.Add(Me.SplitContainer1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 24)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(10, 10, 10, 35)
        Me.Panel1.Size = New System.Drawing.Size(904, 565)
        Me.Panel1.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(10, 10)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TabControl1)
        Me.SplitContainer1.Panel1MinSize = 350
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TextBox_log)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblCloseLog)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lstLogTitle)
        Me.SplitContainer1.Panel2MinSize = 50
        Me.SplitContainer1.Size = New System.Drawing.Size(884, 520)
        Me.SplitContainer1.SplitterDistance = 389
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 2
        '
        'TextBox_log
        '
        Me.TextBox_log.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox_log.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox_log.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox_log.Location = New System.Drawing.Point(2, 18)
        Me.TextBox_log.Multiline = True
        Me.TextBox_log.Name = "TextBox_log"
        Me.TextBox_log.ReadOnly = True
        Me.TextBox_log.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox_log.Size = New System.Drawing.Size(868, 103)
        Me.TextBox_log.TabIndex = 1
        Me.TextBox_log.WordWrap = False
        '
        'lblCloseLog
        '
        Me.lblCloseLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCloseLog.BackColor = System.Drawing.SystemColors.Control
        Me.lblCloseLog.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCloseLog.Location = New System.Drawing.Point(857, 3)
        Me.lblCloseLog.Name = "lblCloseLog"
        Me.lblCloseLog.Size = New System.Drawing.Size(12, 14)
        Me.lblCloseLog.TabIndex = 10
        Me.lblCloseLog.Text = "X"
        Me.lblCloseLog.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lstLogTitle
        '
        Me.lstLogTitle.BackColor = System.Drawing.SystemColors.Control
        Me.lstLogTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstLogTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLogTitle.FormattingEnabled = True
        Me.lstLogTitle.Items.AddRange(New Object() {"Log"})
        Me.lstLogTitle.Location = New System.Drawing.Point(0, 0)
        Me.lstLogTitle.Name = "lstLogTitle"
        Me.lstLogTitle.SelectionMode = System.Windows.Forms.SelectionMode.None
        Me.lstLogTitle.Size = New System.Drawing.Size(884, 126)
        Me.lstLogTitle.TabIndex = 11
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel_urlWS, Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel_clientID})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 567)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(904, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel_urlWS
        '
        Me.ToolStripStatusLabel_urlWS.Name = "ToolStripStatusLabel_urlWS"
        Me.ToolStripStatusLabel_urlWS.Size = New System.Drawing.Size(42, 17)
        Me.ToolStripStatusLabel_urlWS.Text = "http://"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(82, 17)
        Me.ToolStripStatusLabel1.Text = "        Client ID :"
        '
        'ToolStripStatusLabel_clientID
        '
        Me.ToolStripStatusLabel_clientID.Name = "ToolStripStatusLabel_clientID"
        Me.ToolStripStatusLabel_clientID.Size = New System.Drawing.Size(47, 17)
        Me.ToolStripStatusLabel_clientID.Text = "clientID"
        '
        'Button1
        '
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.ImageKey = "package_add.png"
        Me.Button1.ImageList = Me.ImageList1
        Me.Button1.Location = New System.Drawing.Point(306, 95)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(87, 34)
        Me.Button1.TabIndex = 22
        Me.Button1.Text = "Add order"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Enabled = False
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.ImageIndex = 4
        Me.Button2.ImageList = Me.ImageList1
        Me.Button2.Location = New System.Drawing.Point(306, 215)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(92, 34)
        Me.Button2.TabIndex = 26
        Me.Button2.Text = "Open order"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(117, 13)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(49, 13)
        Me.Label16.TabIndex = 25
        Me.Label16.Text = "BASKET"
        '
        'Button3
        '
        Me.Button3.Enabled = False
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button3.ImageIndex = 6
        Me.Button3.ImageList = Me.ImageList1
        Me.Button3.Location = New System.Drawing.Point(306, 155)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(109, 34)
        Me.Button3.TabIndex = 24
        Me.Button3.Text = "Remove order"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button3.UseVisualStyleBackColor = True
        '
        'TreeView1
        '
        Me.TreeView1.ImageIndex = 1
        Me.TreeView1.ImageList = Me.ImageList1
        Me.TreeView1.LineColor = System.Drawing.Color.Empty
        Me.TreeView1.Location = New System.Drawing.Point(17, 29)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 1
        Me.TreeView1.Size = New System.Drawing.Size(283, 300)
        Me.TreeView1.TabIndex = 21
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(540, 194)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(227, 20)
        Me.TextBox1.TabIndex = 18
        '
        'Button4
        '
        Me.Button4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button4.ImageIndex = 8
        Me.Button4.ImageList = Me.ImageList1
        Me.Button4.Location = New System.Drawing.Point(601, 230)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(73, 34)
        Me.Button4.TabIndex = 19
        Me.Button4.Text = "BOOK"
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button4.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(540, 142)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(226, 20)
        Me.TextBox2.TabIndex = 14
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(540, 168)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(227, 20)
        Me.TextBox3.TabIndex = 16
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(430, 145)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(104, 13)
        Me.Label17.TabIndex = 13
        Me.Label17.Text = "Seller Id:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(430, 171)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(104, 13)
        Me.Label18.TabIndex = 15
        Me.Label18.Text = "Voucher number:"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(430, 197)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(104, 13)
        Me.Label19.TabIndex = 17
        Me.Label19.Text = "Payment code:"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.DefaultExt = "xml"
        Me.OpenFileDialog1.FileName = "basket"
        Me.OpenFileDialog1.Filter = "xml file|*.xml"
        Me.OpenFileDialog1.Title = "Chargement du panier"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "xml"
        Me.SaveFileDialog1.FileName = "basket"
        Me.SaveFileDialog1.Filter = "xml file|*.xml"
        Me.SaveFileDialog1.Title = "Sauvegarde du panier"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(904, 589)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip
        Me.MinimumSize = New System.Drawing.Size(700, 550)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Test DTA - V9"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.Contact.ResumeLayout(False)
        Me.Contact.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QuitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button_getproductcatalog As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TextBox_paymentCode As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_sellerId As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_voucherNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Button_BookOrder As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TextBox_log As System.Windows.Forms.TextBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents Button_AddOrder As System.Windows.Forms.Button
    Friend WithEvents Button_RemoveOrder As System.Windows.Forms.Button
    Friend WithEvents Button_OpenOrder As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents Button_checkOnline As System.Windows.Forms.Button
    Friend WithEvents ListView_OnlineStatus As System.Windows.Forms.ListView
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Button_saveBasket As System.Windows.Forms.Button
    Friend WithEvents Button_loadBasket As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ToolStripStatusLabel_urlWS As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel_clientID As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ConfigurationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents MyListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblCloseLog As System.Windows.Forms.Label
    Friend WithEvents lstLogTitle As System.Windows.Forms.ListBox
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TreeViewOrder As System.Windows.Forms.TreeView
    Friend WithEvents dtpOrderDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblOrderDate As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Msk_ConfNum As System.Windows.Forms.MaskedTextBox
    Friend WithEvents lblConfNum As System.Windows.Forms.Label
    Friend WithEvents chkWaitingQueue As System.Windows.Forms.CheckBox
    Friend WithEvents chkTicketContact As System.Windows.Forms.CheckBox
    Friend WithEvents chkOrderContact As System.Windows.Forms.CheckBox
    Friend WithEvents Contact As System.Windows.Forms.TabPage
    Friend WithEvents lblBirthDate As System.Windows.Forms.Label
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents birthDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents GenderChoiceF As System.Windows.Forms.RadioButton
    Friend WithEvents GenderChoiceM As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents cmdBlockIdentification As System.Windows.Forms.Button
    Friend WithEvents cmdUnblockIdentification As System.Windows.Forms.Button
    Friend WithEvents pnlDataCarrier As DataCarrierPanel
    Friend WithEvents lblDatacarrier As System.Windows.Forms.Label
End Class

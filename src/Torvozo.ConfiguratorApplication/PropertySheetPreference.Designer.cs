namespace Torvozo.ConfiguratorApplication
{
    partial class PropertySheetPreference
    {
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PropertySheetPreference));
            this.tabPageB2B = new System.Windows.Forms.TabPage();
            this.tableLayoutPanelB2B = new System.Windows.Forms.TableLayoutPanel();
            this.groupBoxFavoritesB2B = new System.Windows.Forms.GroupBox();
            this.oneToOneB2BCustomer = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.massEditionB2BCustomer = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.tabPageDeliveryNote = new System.Windows.Forms.TabPage();
            this.tableLayoutInvoice = new System.Windows.Forms.TableLayoutPanel();
            this.groupBoxSmallInvoice = new System.Windows.Forms.GroupBox();
            this.labelSInvoiceProduction = new System.Windows.Forms.Label();
            this.labelSInvoiceDetail = new System.Windows.Forms.Label();
            this.labelSInvoiceHeader = new System.Windows.Forms.Label();
            this.tableLayoutSProduction = new System.Windows.Forms.TableLayoutPanel();
            this.massEditionSAutomaticInvoice = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.checkBoxSAutomaticInvoice = new System.Windows.Forms.CheckBox();
            this.massEditionSNumberOfCopy = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.panelSNumberOfCopy = new System.Windows.Forms.Panel();
            this.numericBoxSNumberOfCopy = new TorvoZo.Windows.Forms.NumericBox();
            this.tableLayoutSDetail = new System.Windows.Forms.TableLayoutPanel();
            this.massEditionSInvoiceKeyCardSerial = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.checkBoxSInvoiceShowOnCreditInformation = new System.Windows.Forms.CheckBox();
            this.massEditionSInvoiceShowOnCreditInformation = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.checkBoxSInvoiceKeyCardSerial = new System.Windows.Forms.CheckBox();
            this.tableLayoutSHeader = new System.Windows.Forms.TableLayoutPanel();
            this.massEditionSCompany = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.checkBoxSCorporateName = new System.Windows.Forms.CheckBox();
            this.checkBoxSCompanyAddress = new System.Windows.Forms.CheckBox();
            this.checkBoxSTaxId = new System.Windows.Forms.CheckBox();
            this.massEditionSAddressee = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.checkBoxSAddressee = new System.Windows.Forms.CheckBox();
            this.checkBoxSCompanyLogo = new System.Windows.Forms.CheckBox();
            this.checkBoxSCompanySIRET = new System.Windows.Forms.CheckBox();
            this.checkBoxSOverwrite = new System.Windows.Forms.CheckBox();
            this.groupBoxInvoice = new System.Windows.Forms.GroupBox();
            this.labelInvoiceProduction = new System.Windows.Forms.Label();
            this.labelInvoiceDetail = new System.Windows.Forms.Label();
            this.labelInvoiceHeader = new System.Windows.Forms.Label();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.massEditionAutomaticInvoice = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.massEditionNumberOfCopy = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.checkBoxAutomaticInvoice = new System.Windows.Forms.CheckBox();
            this.panelNumberOfCopy = new System.Windows.Forms.Panel();
            this.numericBoxNumberOfCopy = new TorvoZo.Windows.Forms.NumericBox();
            this.tableLayoutDetail = new System.Windows.Forms.TableLayoutPanel();
            this.massEditionInvoiceKeyCardSerial = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.checkBoxInvoiceShowOnCreditInformation = new System.Windows.Forms.CheckBox();
            this.massEditionInvoiceShowOnCreditInformation = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.checkBoxInvoiceKeyCardSerial = new System.Windows.Forms.CheckBox();
            this.tableLayoutHeader = new System.Windows.Forms.TableLayoutPanel();
            this.massEditionCompany = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.checkBoxCorporateName = new System.Windows.Forms.CheckBox();
            this.checkBoxCompanyAddress = new System.Windows.Forms.CheckBox();
            this.checkBoxTaxId = new System.Windows.Forms.CheckBox();
            this.massEditionAddressee = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.checkBoxAddressee = new System.Windows.Forms.CheckBox();
            this.checkBoxCompanyLogo = new System.Windows.Forms.CheckBox();
            this.checkBoxCompanySIRET = new System.Windows.Forms.CheckBox();
            this.checkBoxOverwrite = new System.Windows.Forms.CheckBox();
            this.tabPageActionPads = new System.Windows.Forms.TabPage();
            this.tableLayoutPanelActionPads = new System.Windows.Forms.TableLayoutPanel();
            this.groupBoxSecondaryActionPads = new System.Windows.Forms.GroupBox();
            this.oneToOnePadsPayment = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.massEditionPadsPayment = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.oneToOnePadsFavorite = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.massEditionPadsFavorite = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.groupBoxMainActionPads = new System.Windows.Forms.GroupBox();
            this.oneToOnePadsShiftHistory = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.massEditionPadsShiftHistory = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.massEditionPadsCashDesk = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.oneToOnePadsCashDesk = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.tabPageFeatures = new System.Windows.Forms.TabPage();
            this.tableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.groupBoxRefund = new System.Windows.Forms.GroupBox();
            this.massEditionAutomaticRefund = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.checkBoxAutoRefund = new System.Windows.Forms.CheckBox();
            this.groupBoxOwner = new System.Windows.Forms.GroupBox();
            this.mandatoryPanel = new TorvoZo.Windows.Forms.MandatoryPanel();
            this.oneToOneOwner = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.labelOwner = new System.Windows.Forms.Label();
            this.groupBoxFavorites = new System.Windows.Forms.GroupBox();
            this.oneToOnePayment = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.oneToOneProduct = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.massEditionPayment = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.oneToOnePriceCategory = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.massEditionProduct = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.massEditionPriceCat = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.groupBoxValidityStartDate = new System.Windows.Forms.GroupBox();
            this.oneToOneDayChangePreference = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.dateTimePickerDayChangeTime = new System.Windows.Forms.DateTimePicker();
            this.checkBoxDepot = new System.Windows.Forms.CheckBox();
            this.oneToOneBeginningOfTransactionAction = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.massEditionBeginningOfTransactionAction = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.massEditionDayChange = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.massEditionDepot = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.groupBoxQuantity = new System.Windows.Forms.GroupBox();
            this.massEditionQtyValidation = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.numericBoxQuantityValidation = new TorvoZo.Windows.Forms.NumericBox();
            this.groupBoxTicketIssuing = new System.Windows.Forms.GroupBox();
            this.massEditionDuplicateTicket = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.checkBoxDuplicateTicket = new System.Windows.Forms.CheckBox();
            this.massEditionImmediateTicket = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.checkBoxImmediatTicket = new System.Windows.Forms.CheckBox();
            this.groupBoxShift = new System.Windows.Forms.GroupBox();
            this.massEditionTurnoverDisplay = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.checkBoxTurnoverDisplay = new System.Windows.Forms.CheckBox();
            this.groupBoxCancellation = new System.Windows.Forms.GroupBox();
            this.dateTimePickerCancellationPeriod = new System.Windows.Forms.DateTimePicker();
            this.massEditionPeriod = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.groupBoxRideHistory = new System.Windows.Forms.GroupBox();
            this.massEditionRideStartDate = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.dateTimePickerStartRide = new System.Windows.Forms.DateTimePicker();
            this.tabControl = new System.Windows.Forms.TabControl();
            this.massEditionSDeliveryMode = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.massEditionSConfirmation = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.oneToOneSDeliveryMode = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.checkBoxSConfirmation = new System.Windows.Forms.CheckBox();
            this.massEditionDeliveryMode = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.massEditionConfirmation = new TorvoZo.Windows.Forms.MassEditionLabel();
            this.oneToOneDeliveryMode = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.checkBoxConfirmation = new System.Windows.Forms.CheckBox();
            this.panelUserControl.SuspendLayout();
            this.tabPageB2B.SuspendLayout();
            this.tableLayoutPanelB2B.SuspendLayout();
            this.groupBoxFavoritesB2B.SuspendLayout();
            this.tabPageDeliveryNote.SuspendLayout();
            this.tableLayoutInvoice.SuspendLayout();
            this.groupBoxSmallInvoice.SuspendLayout();
            this.tableLayoutSProduction.SuspendLayout();
            this.panelSNumberOfCopy.SuspendLayout();
            this.tableLayoutSDetail.SuspendLayout();
            this.tableLayoutSHeader.SuspendLayout();
            this.groupBoxInvoice.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.panelNumberOfCopy.SuspendLayout();
            this.tableLayoutDetail.SuspendLayout();
            this.tableLayoutHeader.SuspendLayout();
            this.tabPageActionPads.SuspendLayout();
            this.tableLayoutPanelActionPads.SuspendLayout();
            this.groupBoxSecondaryActionPads.SuspendLayout();
            this.groupBoxMainActionPads.SuspendLayout();
            this.tabPageFeatures.SuspendLayout();
            this.tableLayoutPanel.SuspendLayout();
            this.groupBoxRefund.SuspendLayout();
            this.groupBoxOwner.SuspendLayout();
            this.mandatoryPanel.SuspendLayout();
            this.groupBoxFavorites.SuspendLayout();
            this.groupBoxValidityStartDate.SuspendLayout();
            this.groupBoxQuantity.SuspendLayout();
            this.groupBoxTicketIssuing.SuspendLayout();
            this.groupBoxShift.SuspendLayout();
            this.groupBoxCancellation.SuspendLayout();
            this.groupBoxRideHistory.SuspendLayout();
            this.tabControl.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelUserControl
            // 
            this.panelUserControl.Controls.Add(this.tabControl);
            this.panelUserControl.Size = new System.Drawing.Size(837, 541);
            this.panelUserControl.TabIndex = 0;
            // 
            // tabPageB2B
            // 
            this.tabPageB2B.BackColor = System.Drawing.SystemColors.Control;
            this.tabPageB2B.Controls.Add(this.tableLayoutPanelB2B);
            this.tabPageB2B.Location = new System.Drawing.Point(4, 32);
            this.tabPageB2B.Name = "tabPageB2B";
            this.tabPageB2B.Size = new System.Drawing.Size(829, 462);
            this.tabPageB2B.TabIndex = 2;
            this.tabPageB2B.Text = "B2b Preference";
            // 
            // tableLayoutPanelB2B
            // 
            this.tableLayoutPanelB2B.ColumnCount = 1;
            this.tableLayoutPanelB2B.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelB2B.Controls.Add(this.groupBoxFavoritesB2B, 0, 0);
            this.tableLayoutPanelB2B.Dock = System.Windows.Forms.DockStyle.Top;
            this.tableLayoutPanelB2B.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanelB2B.Name = "tableLayoutPanelB2B";
            this.tableLayoutPanelB2B.RowCount = 2;
            this.tableLayoutPanelB2B.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 54F));
            this.tableLayoutPanelB2B.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 101F));
            this.tableLayoutPanelB2B.Size = new System.Drawing.Size(829, 61);
            this.tableLayoutPanelB2B.TabIndex = 1;
            // 
            // groupBoxFavoritesB2B
            // 
            this.groupBoxFavoritesB2B.Controls.Add(this.oneToOneB2BCustomer);
            this.groupBoxFavoritesB2B.Controls.Add(this.massEditionB2BCustomer);
            this.groupBoxFavoritesB2B.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxFavoritesB2B.Location = new System.Drawing.Point(3, 3);
            this.groupBoxFavoritesB2B.Name = "groupBoxFavoritesB2B";
            this.groupBoxFavoritesB2B.Size = new System.Drawing.Size(823, 48);
            this.groupBoxFavoritesB2B.TabIndex = 0;
            this.groupBoxFavoritesB2B.TabStop = false;
            this.groupBoxFavoritesB2B.Text = "_favorites";
            // 
            // oneToOneB2BCustomer
            // 
            this.oneToOneB2BCustomer.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOneB2BCustomer.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneB2BCustomer.ButtonBrowseImage")));
            this.oneToOneB2BCustomer.ButtonBrowseVisible = false;
            this.oneToOneB2BCustomer.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneB2BCustomer.ButtonEditImage")));
            this.oneToOneB2BCustomer.ButtonEditVisible = false;
            this.oneToOneB2BCustomer.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOneB2BCustomer.Location = new System.Drawing.Point(153, 20);
            this.oneToOneB2BCustomer.Name = "oneToOneB2BCustomer";
            this.oneToOneB2BCustomer.SelectedObject = null;
            this.oneToOneB2BCustomer.Size = new System.Drawing.Size(667, 21);
            this.oneToOneB2BCustomer.Sorted = false;
            this.oneToOneB2BCustomer.TabIndex = 1;
            this.oneToOneB2BCustomer.WithNullObject = false;
            this.oneToOneB2BCustomer.SelectedObjectChanged += new System.EventHandler(this.oneToOneB2BCustomer_SelectedObjectChanged);
            // 
            // massEditionB2BCustomer
            // 
            this.massEditionB2BCustomer.AutoSize = true;
            this.massEditionB2BCustomer.Location = new System.Drawing.Point(6, 24);
            this.massEditionB2BCustomer.Name = "massEditionB2BCustomer";
            this.massEditionB2BCustomer.Size = new System.Drawing.Size(87, 13);
            this.massEditionB2BCustomer.TabIndex = 0;
            this.massEditionB2BCustomer.Text = "_b2b Customer :";
            this.massEditionB2BCustomer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // tabPageDeliveryNote
            // 
            this.tabPageDeliveryNote.BackColor = System.Drawing.SystemColors.Control;
            this.tabPageDeliveryNote.Controls.Add(this.tableLayoutInvoice);
            this.tabPageDeliveryNote.Location = new System.Drawing.Point(4, 32);
            this.tabPageDeliveryNote.Name = "tabPageDeliveryNote";
            this.tabPageDeliveryNote.Padding = new System.Windows.Forms.Padding(3);
            this.tabPageDeliveryNote.Size = new System.Drawing.Size(829, 505);
            this.tabPageDeliveryNote.TabIndex = 5;
            this.tabPageDeliveryNote.Text = "Delivery Note";
            // 
            // tableLayoutInvoice
            // 
            this.tableLayoutInvoice.BackColor = System.Drawing.SystemColors.Control;
            this.tableLayoutInvoice.ColumnCount = 2;
            this.tableLayoutInvoice.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutInvoice.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutInvoice.Controls.Add(this.groupBoxSmallInvoice, 0, 0);
            this.tableLayoutInvoice.Controls.Add(this.groupBoxInvoice, 1, 0);
            this.tableLayoutInvoice.Dock = System.Windows.Forms.DockStyle.Top;
            this.tableLayoutInvoice.Location = new System.Drawing.Point(3, 3);
            this.tableLayoutInvoice.Name = "tableLayoutInvoice";
            this.tableLayoutInvoice.RowCount = 2;
            this.tableLayoutInvoice.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 483F));
            this.tableLayoutInvoice.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8F));
            this.tableLayoutInvoice.Size = new System.Drawing.Size(823, 496);
            this.tableLayoutInvoice.TabIndex = 0;
            // 
            // groupBoxSmallInvoice
            // 
            this.groupBoxSmallInvoice.Controls.Add(this.labelSInvoiceProduction);
            this.groupBoxSmallInvoice.Controls.Add(this.labelSInvoiceDetail);
            this.groupBoxSmallInvoice.Controls.Add(this.labelSInvoiceHeader);
            this.groupBoxSmallInvoice.Controls.Add(this.tableLayoutSProduction);
            this.groupBoxSmallInvoice.Controls.Add(this.tableLayoutSDetail);
            this.groupBoxSmallInvoice.Controls.Add(this.tableLayoutSHeader);
            this.groupBoxSmallInvoice.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxSmallInvoice.Location = new System.Drawing.Point(3, 3);
            this.groupBoxSmallInvoice.Name = "groupBoxSmallInvoice";
            this.groupBoxSmallInvoice.Size = new System.Drawing.Size(405, 477);
            this.groupBoxSmallInvoice.TabIndex = 0;
            this.groupBoxSmallInvoice.TabStop = false;
            this.groupBoxSmallInvoice.Text = "Small Invoice";
            // 
            // labelSInvoiceProduction
            // 
            this.labelSInvoiceProduction.AutoSize = true;
            this.labelSInvoiceProduction.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelSInvoiceProduction.Location = new System.Drawing.Point(9, 320);
            this.labelSInvoiceProduction.Name = "labelSInvoiceProduction";
            this.labelSInvoiceProduction.Size = new System.Drawing.Size(58, 13);
            this.labelSInvoiceProduction.TabIndex = 4;
            this.labelSInvoiceProduction.Text = "Production";
            // 
            // labelSInvoiceDetail
            // 
            this.labelSInvoiceDetail.AutoSize = true;
            this.labelSInvoiceDetail.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelSInvoiceDetail.Location = new System.Drawing.Point(9, 235);
            this.labelSInvoiceDetail.Name = "labelSInvoiceDetail";
            this.labelSInvoiceDetail.Size = new System.Drawing.Size(34, 13);
            this.labelSInvoiceDetail.TabIndex = 2;
            this.labelSInvoiceDetail.Text = "Detail";
            // 
            // labelSInvoiceHeader
            // 
            this.labelSInvoiceHeader.AutoSize = true;
            this.labelSInvoiceHeader.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelSInvoiceHeader.Location = new System.Drawing.Point(9, 17);
            this.labelSInvoiceHeader.Name = "labelSInvoiceHeader";
            this.labelSInvoiceHeader.Size = new System.Drawing.Size(42, 13);
            this.labelSInvoiceHeader.TabIndex = 0;
            this.labelSInvoiceHeader.Text = "Header";
            // 
            // tableLayoutSProduction
            // 
            this.tableLayoutSProduction.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutSProduction.ColumnCount = 2;
            this.tableLayoutSProduction.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 156F));
            this.tableLayoutSProduction.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutSProduction.Controls.Add(this.oneToOneSDeliveryMode, 1, 0);
            this.tableLayoutSProduction.Controls.Add(this.massEditionSAutomaticInvoice, 0, 2);
            this.tableLayoutSProduction.Controls.Add(this.checkBoxSAutomaticInvoice, 1, 2);
            this.tableLayoutSProduction.Controls.Add(this.massEditionSNumberOfCopy, 0, 3);
            this.tableLayoutSProduction.Controls.Add(this.panelSNumberOfCopy, 1, 3);
            this.tableLayoutSProduction.Controls.Add(this.massEditionSDeliveryMode, 0, 0);
            this.tableLayoutSProduction.Controls.Add(this.massEditionSConfirmation, 0, 1);
            this.tableLayoutSProduction.Controls.Add(this.checkBoxSConfirmation, 1, 1);
            this.tableLayoutSProduction.Location = new System.Drawing.Point(6, 339);
            this.tableLayoutSProduction.Name = "tableLayoutSProduction";
            this.tableLayoutSProduction.RowCount = 5;
            this.tableLayoutSProduction.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutSProduction.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutSProduction.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutSProduction.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.tableLayoutSProduction.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutSProduction.Size = new System.Drawing.Size(393, 132);
            this.tableLayoutSProduction.TabIndex = 5;
            // 
            // massEditionSAutomaticInvoice
            // 
            this.massEditionSAutomaticInvoice.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.massEditionSAutomaticInvoice.AutoSize = true;
            this.massEditionSAutomaticInvoice.Location = new System.Drawing.Point(3, 56);
            this.massEditionSAutomaticInvoice.Name = "massEditionSAutomaticInvoice";
            this.massEditionSAutomaticInvoice.Size = new System.Drawing.Size(45, 13);
            this.massEditionSAutomaticInvoice.TabIndex = 4;
            this.massEditionSAutomaticInvoice.Text = "Issuing:";
            this.massEditionSAutomaticInvoice.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // checkBoxSAutomaticInvoice
            // 
            this.checkBoxSAutomaticInvoice.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxSAutomaticInvoice.AutoSize = true;
            this.checkBoxSAutomaticInvoice.Location = new System.Drawing.Point(159, 54);
            this.checkBoxSAutomaticInvoice.Name = "checkBoxSAutomaticInvoice";
            this.checkBoxSAutomaticInvoice.Size = new System.Drawing.Size(117, 17);
            this.checkBoxSAutomaticInvoice.TabIndex = 5;
            this.checkBoxSAutomaticInvoice.Text = "Start Automatically";
            this.checkBoxSAutomaticInvoice.UseVisualStyleBackColor = true;
            this.checkBoxSAutomaticInvoice.CheckedChanged += new System.EventHandler(this.checkBoxSAutomaticInvoice_CheckedChanged);
            // 
            // massEditionSNumberOfCopy
            // 
            this.massEditionSNumberOfCopy.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.massEditionSNumberOfCopy.AutoSize = true;
            this.massEditionSNumberOfCopy.Location = new System.Drawing.Point(3, 54);
            this.massEditionSNumberOfCopy.Name = "massEditionSNumberOfCopy";
            this.massEditionSNumberOfCopy.Size = new System.Drawing.Size(90, 13);
            this.massEditionSNumberOfCopy.TabIndex = 8;
            this.massEditionSNumberOfCopy.Text = "Number of copy :";
            this.massEditionSNumberOfCopy.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // panelSNumberOfCopy
            // 
            this.panelSNumberOfCopy.Controls.Add(this.numericBoxSNumberOfCopy);
            this.panelSNumberOfCopy.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelSNumberOfCopy.Location = new System.Drawing.Point(159, 103);
            this.panelSNumberOfCopy.Name = "panelSNumberOfCopy";
            this.panelSNumberOfCopy.Size = new System.Drawing.Size(231, 26);
            this.panelSNumberOfCopy.TabIndex = 9;
            // 
            // numericBoxSNumberOfCopy
            // 
            this.numericBoxSNumberOfCopy.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.numericBoxSNumberOfCopy.Location = new System.Drawing.Point(0, 3);
            this.numericBoxSNumberOfCopy.Name = "numericBoxSNumberOfCopy";
            this.numericBoxSNumberOfCopy.Size = new System.Drawing.Size(91, 21);
            this.numericBoxSNumberOfCopy.TabIndex = 0;
            this.numericBoxSNumberOfCopy.Text = "0";
            this.numericBoxSNumberOfCopy.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.numericBoxSNumberOfCopy.Value = 0D;
            this.numericBoxSNumberOfCopy.ValueChanged += new System.EventHandler(this.numericBoxSNumberOfCopy_ValueChanged);
            // 
            // tableLayoutSDetail
            // 
            this.tableLayoutSDetail.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutSDetail.ColumnCount = 2;
            this.tableLayoutSDetail.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 156F));
            this.tableLayoutSDetail.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutSDetail.Controls.Add(this.massEditionSInvoiceKeyCardSerial, 0, 0);
            this.tableLayoutSDetail.Controls.Add(this.checkBoxSInvoiceShowOnCreditInformation, 1, 1);
            this.tableLayoutSDetail.Controls.Add(this.massEditionSInvoiceShowOnCreditInformation, 0, 1);
            this.tableLayoutSDetail.Controls.Add(this.checkBoxSInvoiceKeyCardSerial, 1, 0);
            this.tableLayoutSDetail.Location = new System.Drawing.Point(6, 254);
            this.tableLayoutSDetail.Name = "tableLayoutSDetail";
            this.tableLayoutSDetail.RowCount = 2;
            this.tableLayoutSDetail.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutSDetail.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutSDetail.Size = new System.Drawing.Size(393, 52);
            this.tableLayoutSDetail.TabIndex = 3;
            // 
            // massEditionSInvoiceKeyCardSerial
            // 
            this.massEditionSInvoiceKeyCardSerial.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.massEditionSInvoiceKeyCardSerial.AutoSize = true;
            this.massEditionSInvoiceKeyCardSerial.Location = new System.Drawing.Point(3, 6);
            this.massEditionSInvoiceKeyCardSerial.Name = "massEditionSInvoiceKeyCardSerial";
            this.massEditionSInvoiceKeyCardSerial.Size = new System.Drawing.Size(121, 13);
            this.massEditionSInvoiceKeyCardSerial.TabIndex = 0;
            this.massEditionSInvoiceKeyCardSerial.Text = "KeyCard Serial Number:";
            this.massEditionSInvoiceKeyCardSerial.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // checkBoxSInvoiceShowOnCreditInformation
            // 
            this.checkBoxSInvoiceShowOnCreditInformation.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxSInvoiceShowOnCreditInformation.AutoSize = true;
            this.checkBoxSInvoiceShowOnCreditInformation.Location = new System.Drawing.Point(159, 30);
            this.checkBoxSInvoiceShowOnCreditInformation.Name = "checkBoxSInvoiceShowOnCreditInformation";
            this.checkBoxSInvoiceShowOnCreditInformation.Size = new System.Drawing.Size(97, 17);
            this.checkBoxSInvoiceShowOnCreditInformation.TabIndex = 3;
            this.checkBoxSInvoiceShowOnCreditInformation.Text = "Show Amounts";
            this.checkBoxSInvoiceShowOnCreditInformation.UseVisualStyleBackColor = true;
            this.checkBoxSInvoiceShowOnCreditInformation.CheckedChanged += new System.EventHandler(this.checkBoxSInvoiceShowOnCreditInformation_CheckedChanged);
            // 
            // massEditionSInvoiceShowOnCreditInformation
            // 
            this.massEditionSInvoiceShowOnCreditInformation.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.massEditionSInvoiceShowOnCreditInformation.AutoSize = true;
            this.massEditionSInvoiceShowOnCreditInformation.Location = new System.Drawing.Point(3, 32);
            this.massEditionSInvoiceShowOnCreditInformation.Name = "massEditionSInvoiceShowOnCreditInformation";
            this.massEditionSInvoiceShowOnCreditInformation.Size = new System.Drawing.Size(117, 13);
            this.massEditionSInvoiceShowOnCreditInformation.TabIndex = 2;
            this.massEditionSInvoiceShowOnCreditInformation.Text = "On-Credit Information:";
            this.massEditionSInvoiceShowOnCreditInformation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // checkBoxSInvoiceKeyCardSerial
            // 
            this.checkBoxSInvoiceKeyCardSerial.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxSInvoiceKeyCardSerial.AutoSize = true;
            this.checkBoxSInvoiceKeyCardSerial.Location = new System.Drawing.Point(159, 4);
            this.checkBoxSInvoiceKeyCardSerial.Name = "checkBoxSInvoiceKeyCardSerial";
            this.checkBoxSInvoiceKeyCardSerial.Size = new System.Drawing.Size(111, 17);
            this.checkBoxSInvoiceKeyCardSerial.TabIndex = 1;
            this.checkBoxSInvoiceKeyCardSerial.Text = "Print on Each Line";
            this.checkBoxSInvoiceKeyCardSerial.UseVisualStyleBackColor = true;
            this.checkBoxSInvoiceKeyCardSerial.CheckedChanged += new System.EventHandler(this.checkBoxSInvoiceKeyCardSerial_CheckedChanged);
            // 
            // tableLayoutSHeader
            // 
            this.tableLayoutSHeader.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutSHeader.ColumnCount = 2;
            this.tableLayoutSHeader.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 156F));
            this.tableLayoutSHeader.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutSHeader.Controls.Add(this.massEditionSCompany, 0, 0);
            this.tableLayoutSHeader.Controls.Add(this.checkBoxSCorporateName, 1, 0);
            this.tableLayoutSHeader.Controls.Add(this.checkBoxSCompanyAddress, 1, 1);
            this.tableLayoutSHeader.Controls.Add(this.checkBoxSTaxId, 1, 2);
            this.tableLayoutSHeader.Controls.Add(this.massEditionSAddressee, 0, 5);
            this.tableLayoutSHeader.Controls.Add(this.checkBoxSAddressee, 1, 5);
            this.tableLayoutSHeader.Controls.Add(this.checkBoxSCompanyLogo, 1, 3);
            this.tableLayoutSHeader.Controls.Add(this.checkBoxSCompanySIRET, 1, 4);
            this.tableLayoutSHeader.Controls.Add(this.checkBoxSOverwrite, 1, 6);
            this.tableLayoutSHeader.Location = new System.Drawing.Point(6, 35);
            this.tableLayoutSHeader.Name = "tableLayoutSHeader";
            this.tableLayoutSHeader.RowCount = 7;
            this.tableLayoutSHeader.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutSHeader.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutSHeader.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutSHeader.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutSHeader.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutSHeader.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutSHeader.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutSHeader.Size = new System.Drawing.Size(393, 185);
            this.tableLayoutSHeader.TabIndex = 1;
            // 
            // massEditionSCompany
            // 
            this.massEditionSCompany.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.massEditionSCompany.AutoSize = true;
            this.massEditionSCompany.Location = new System.Drawing.Point(3, 6);
            this.massEditionSCompany.Name = "massEditionSCompany";
            this.massEditionSCompany.Size = new System.Drawing.Size(56, 13);
            this.massEditionSCompany.TabIndex = 0;
            this.massEditionSCompany.Text = "Company:";
            this.massEditionSCompany.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // checkBoxSCorporateName
            // 
            this.checkBoxSCorporateName.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxSCorporateName.AutoSize = true;
            this.checkBoxSCorporateName.Location = new System.Drawing.Point(159, 4);
            this.checkBoxSCorporateName.Name = "checkBoxSCorporateName";
            this.checkBoxSCorporateName.Size = new System.Drawing.Size(105, 17);
            this.checkBoxSCorporateName.TabIndex = 1;
            this.checkBoxSCorporateName.Text = "Corporate Name";
            this.checkBoxSCorporateName.UseVisualStyleBackColor = true;
            this.checkBoxSCorporateName.CheckedChanged += new System.EventHandler(this.checkBoxSCorporateName_CheckedChanged);
            // 
            // checkBoxSCompanyAddress
            // 
            this.checkBoxSCompanyAddress.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxSCompanyAddress.AutoSize = true;
            this.checkBoxSCompanyAddress.Location = new System.Drawing.Point(159, 29);
            this.checkBoxSCompanyAddress.Name = "checkBoxSCompanyAddress";
            this.checkBoxSCompanyAddress.Size = new System.Drawing.Size(65, 17);
            this.checkBoxSCompanyAddress.TabIndex = 2;
            this.checkBoxSCompanyAddress.Text = "Address";
            this.checkBoxSCompanyAddress.UseVisualStyleBackColor = true;
            this.checkBoxSCompanyAddress.CheckedChanged += new System.EventHandler(this.checkBoxSCompanyAddress_CheckedChanged);
            // 
            // checkBoxSTaxId
            // 
            this.checkBoxSTaxId.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxSTaxId.AutoSize = true;
            this.checkBoxSTaxId.Location = new System.Drawing.Point(159, 54);
            this.checkBoxSTaxId.Name = "checkBoxSTaxId";
            this.checkBoxSTaxId.Size = new System.Drawing.Size(110, 17);
            this.checkBoxSTaxId.TabIndex = 3;
            this.checkBoxSTaxId.Text = "Tax Identification";
            this.checkBoxSTaxId.UseVisualStyleBackColor = true;
            this.checkBoxSTaxId.CheckedChanged += new System.EventHandler(this.checkBoxSTaxId_CheckedChanged);
            // 
            // massEditionSAddressee
            // 
            this.massEditionSAddressee.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.massEditionSAddressee.AutoSize = true;
            this.massEditionSAddressee.Location = new System.Drawing.Point(3, 131);
            this.massEditionSAddressee.Name = "massEditionSAddressee";
            this.massEditionSAddressee.Size = new System.Drawing.Size(62, 13);
            this.massEditionSAddressee.TabIndex = 6;
            this.massEditionSAddressee.Text = "Addressee:";
            this.massEditionSAddressee.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // checkBoxSAddressee
            // 
            this.checkBoxSAddressee.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxSAddressee.AutoSize = true;
            this.checkBoxSAddressee.Location = new System.Drawing.Point(159, 129);
            this.checkBoxSAddressee.Name = "checkBoxSAddressee";
            this.checkBoxSAddressee.Size = new System.Drawing.Size(65, 17);
            this.checkBoxSAddressee.TabIndex = 7;
            this.checkBoxSAddressee.Text = "Address";
            this.checkBoxSAddressee.UseVisualStyleBackColor = true;
            this.checkBoxSAddressee.CheckedChanged += new System.EventHandler(this.checkBoxSAddressee_CheckedChanged);
            // 
            // checkBoxSCompanyLogo
            // 
            this.checkBoxSCompanyLogo.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxSCompanyLogo.AutoSize = true;
            this.checkBoxSCompanyLogo.Location = new System.Drawing.Point(159, 79);
            this.checkBoxSCompanyLogo.Name = "checkBoxSCompanyLogo";
            this.checkBoxSCompanyLogo.Size = new System.Drawing.Size(49, 17);
            this.checkBoxSCompanyLogo.TabIndex = 4;
            this.checkBoxSCompanyLogo.Text = "Logo";
            this.checkBoxSCompanyLogo.UseVisualStyleBackColor = true;
            this.checkBoxSCompanyLogo.CheckedChanged += new System.EventHandler(this.checkBoxSCompanyLogo_CheckedChanged);
            // 
            // checkBoxSCompanySIRET
            // 
            this.checkBoxSCompanySIRET.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxSCompanySIRET.AutoSize = true;
            this.checkBoxSCompanySIRET.Location = new System.Drawing.Point(159, 104);
            this.checkBoxSCompanySIRET.Name = "checkBoxSCompanySIRET";
            this.checkBoxSCompanySIRET.Size = new System.Drawing.Size(55, 17);
            this.checkBoxSCompanySIRET.TabIndex = 5;
            this.checkBoxSCompanySIRET.Text = "SIRET";
            this.checkBoxSCompanySIRET.UseVisualStyleBackColor = true;
            this.checkBoxSCompanySIRET.CheckedChanged += new System.EventHandler(this.checkBoxSCompanySIRET_CheckedChanged);
            // 
            // checkBoxSOverwrite
            // 
            this.checkBoxSOverwrite.AutoSize = true;
            this.checkBoxSOverwrite.Location = new System.Drawing.Point(159, 153);
            this.checkBoxSOverwrite.Name = "checkBoxSOverwrite";
            this.checkBoxSOverwrite.Size = new System.Drawing.Size(74, 17);
            this.checkBoxSOverwrite.TabIndex = 8;
            this.checkBoxSOverwrite.Text = "Overwrite";
            this.checkBoxSOverwrite.UseVisualStyleBackColor = true;
            this.checkBoxSOverwrite.CheckedChanged += new System.EventHandler(this.checkBoxSOverwrite_CheckedChanged);
            // 
            // groupBoxInvoice
            // 
            this.groupBoxInvoice.Controls.Add(this.labelInvoiceProduction);
            this.groupBoxInvoice.Controls.Add(this.labelInvoiceDetail);
            this.groupBoxInvoice.Controls.Add(this.labelInvoiceHeader);
            this.groupBoxInvoice.Controls.Add(this.tableLayoutPanel2);
            this.groupBoxInvoice.Controls.Add(this.tableLayoutDetail);
            this.groupBoxInvoice.Controls.Add(this.tableLayoutHeader);
            this.groupBoxInvoice.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxInvoice.Location = new System.Drawing.Point(414, 3);
            this.groupBoxInvoice.Name = "groupBoxInvoice";
            this.groupBoxInvoice.Size = new System.Drawing.Size(406, 477);
            this.groupBoxInvoice.TabIndex = 1;
            this.groupBoxInvoice.TabStop = false;
            this.groupBoxInvoice.Text = "Invoice";
            // 
            // labelInvoiceProduction
            // 
            this.labelInvoiceProduction.AutoSize = true;
            this.labelInvoiceProduction.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelInvoiceProduction.Location = new System.Drawing.Point(8, 320);
            this.labelInvoiceProduction.Name = "labelInvoiceProduction";
            this.labelInvoiceProduction.Size = new System.Drawing.Size(58, 13);
            this.labelInvoiceProduction.TabIndex = 4;
            this.labelInvoiceProduction.Text = "Production";
            // 
            // labelInvoiceDetail
            // 
            this.labelInvoiceDetail.AutoSize = true;
            this.labelInvoiceDetail.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelInvoiceDetail.Location = new System.Drawing.Point(8, 234);
            this.labelInvoiceDetail.Name = "labelInvoiceDetail";
            this.labelInvoiceDetail.Size = new System.Drawing.Size(34, 13);
            this.labelInvoiceDetail.TabIndex = 2;
            this.labelInvoiceDetail.Text = "Detail";
            // 
            // labelInvoiceHeader
            // 
            this.labelInvoiceHeader.AutoSize = true;
            this.labelInvoiceHeader.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelInvoiceHeader.Location = new System.Drawing.Point(10, 17);
            this.labelInvoiceHeader.Name = "labelInvoiceHeader";
            this.labelInvoiceHeader.Size = new System.Drawing.Size(42, 13);
            this.labelInvoiceHeader.TabIndex = 0;
            this.labelInvoiceHeader.Text = "Header";
            // 
            // tableLayoutPanel2
            // 
            this.tableLayoutPanel2.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanel2.ColumnCount = 2;
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 156F));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel2.Controls.Add(this.massEditionDeliveryMode, 0, 0);
            this.tableLayoutPanel2.Controls.Add(this.oneToOneDeliveryMode, 1, 0);
            this.tableLayoutPanel2.Controls.Add(this.massEditionConfirmation, 0, 1);
            this.tableLayoutPanel2.Controls.Add(this.checkBoxConfirmation, 1, 1);
            this.tableLayoutPanel2.Controls.Add(this.massEditionAutomaticInvoice, 0, 2);
            this.tableLayoutPanel2.Controls.Add(this.checkBoxAutomaticInvoice, 1, 2);
            this.tableLayoutPanel2.Controls.Add(this.massEditionNumberOfCopy, 0, 3);
            this.tableLayoutPanel2.Controls.Add(this.panelNumberOfCopy, 1, 3);
            this.tableLayoutPanel2.Location = new System.Drawing.Point(5, 339);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            this.tableLayoutPanel2.RowCount = 5;
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel2.Size = new System.Drawing.Size(393, 132);
            this.tableLayoutPanel2.TabIndex = 5;
            // 
            // massEditionAutomaticInvoice
            // 
            this.massEditionAutomaticInvoice.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.massEditionAutomaticInvoice.AutoSize = true;
            this.massEditionAutomaticInvoice.Location = new System.Drawing.Point(3, 56);
            this.massEditionAutomaticInvoice.Name = "massEditionAutomaticInvoice";
            this.massEditionAutomaticInvoice.Size = new System.Drawing.Size(45, 13);
            this.massEditionAutomaticInvoice.TabIndex = 4;
            this.massEditionAutomaticInvoice.Text = "Issuing:";
            this.massEditionAutomaticInvoice.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // massEditionNumberOfCopy
            // 
            this.massEditionNumberOfCopy.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.massEditionNumberOfCopy.AutoSize = true;
            this.massEditionNumberOfCopy.Location = new System.Drawing.Point(3, 54);
            this.massEditionNumberOfCopy.Name = "massEditionNumberOfCopy";
            this.massEditionNumberOfCopy.Size = new System.Drawing.Size(90, 13);
            this.massEditionNumberOfCopy.TabIndex = 8;
            this.massEditionNumberOfCopy.Text = "Number of copy :";
            this.massEditionNumberOfCopy.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // checkBoxAutomaticInvoice
            // 
            this.checkBoxAutomaticInvoice.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxAutomaticInvoice.AutoSize = true;
            this.checkBoxAutomaticInvoice.Location = new System.Drawing.Point(159, 54);
            this.checkBoxAutomaticInvoice.Name = "checkBoxAutomaticInvoice";
            this.checkBoxAutomaticInvoice.Size = new System.Drawing.Size(117, 17);
            this.checkBoxAutomaticInvoice.TabIndex = 5;
            this.checkBoxAutomaticInvoice.Text = "Start Automatically";
            this.checkBoxAutomaticInvoice.UseVisualStyleBackColor = true;
            this.checkBoxAutomaticInvoice.CheckedChanged += new System.EventHandler(this.checkBoxAutomaticInvoice_CheckedChanged);
            // 
            // panelNumberOfCopy
            // 
            this.panelNumberOfCopy.Controls.Add(this.numericBoxNumberOfCopy);
            this.panelNumberOfCopy.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelNumberOfCopy.Location = new System.Drawing.Point(159, 103);
            this.panelNumberOfCopy.Name = "panelNumberOfCopy";
            this.panelNumberOfCopy.Size = new System.Drawing.Size(231, 26);
            this.panelNumberOfCopy.TabIndex = 9;
            // 
            // numericBoxNumberOfCopy
            // 
            this.numericBoxNumberOfCopy.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.numericBoxNumberOfCopy.Location = new System.Drawing.Point(0, 3);
            this.numericBoxNumberOfCopy.Name = "numericBoxNumberOfCopy";
            this.numericBoxNumberOfCopy.Size = new System.Drawing.Size(91, 21);
            this.numericBoxNumberOfCopy.TabIndex = 0;
            this.numericBoxNumberOfCopy.Text = "0";
            this.numericBoxNumberOfCopy.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.numericBoxNumberOfCopy.Value = 0D;
            this.numericBoxNumberOfCopy.ValueChanged += new System.EventHandler(this.numericBoxNumberOfCopy_ValueChanged);
            // 
            // tableLayoutDetail
            // 
            this.tableLayoutDetail.ColumnCount = 2;
            this.tableLayoutDetail.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 156F));
            this.tableLayoutDetail.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutDetail.Controls.Add(this.massEditionInvoiceKeyCardSerial, 0, 0);
            this.tableLayoutDetail.Controls.Add(this.checkBoxInvoiceShowOnCreditInformation, 1, 1);
            this.tableLayoutDetail.Controls.Add(this.massEditionInvoiceShowOnCreditInformation, 0, 1);
            this.tableLayoutDetail.Controls.Add(this.checkBoxInvoiceKeyCardSerial, 1, 0);
            this.tableLayoutDetail.Location = new System.Drawing.Point(5, 253);
            this.tableLayoutDetail.Name = "tableLayoutDetail";
            this.tableLayoutDetail.RowCount = 2;
            this.tableLayoutDetail.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutDetail.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutDetail.Size = new System.Drawing.Size(393, 52);
            this.tableLayoutDetail.TabIndex = 3;
            // 
            // massEditionInvoiceKeyCardSerial
            // 
            this.massEditionInvoiceKeyCardSerial.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.massEditionInvoiceKeyCardSerial.AutoSize = true;
            this.massEditionInvoiceKeyCardSerial.Location = new System.Drawing.Point(3, 6);
            this.massEditionInvoiceKeyCardSerial.Name = "massEditionInvoiceKeyCardSerial";
            this.massEditionInvoiceKeyCardSerial.Size = new System.Drawing.Size(121, 13);
            this.massEditionInvoiceKeyCardSerial.TabIndex = 0;
            this.massEditionInvoiceKeyCardSerial.Text = "KeyCard Serial Number:";
            this.massEditionInvoiceKeyCardSerial.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // checkBoxInvoiceShowOnCreditInformation
            // 
            this.checkBoxInvoiceShowOnCreditInformation.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxInvoiceShowOnCreditInformation.AutoSize = true;
            this.checkBoxInvoiceShowOnCreditInformation.Location = new System.Drawing.Point(159, 30);
            this.checkBoxInvoiceShowOnCreditInformation.Name = "checkBoxInvoiceShowOnCreditInformation";
            this.checkBoxInvoiceShowOnCreditInformation.Size = new System.Drawing.Size(97, 17);
            this.checkBoxInvoiceShowOnCreditInformation.TabIndex = 3;
            this.checkBoxInvoiceShowOnCreditInformation.Text = "Show Amounts";
            this.checkBoxInvoiceShowOnCreditInformation.UseVisualStyleBackColor = true;
            this.checkBoxInvoiceShowOnCreditInformation.CheckedChanged += new System.EventHandler(this.checkBoxInvoiceShowOnCreditInformation_CheckedChanged);
            // 
            // massEditionInvoiceShowOnCreditInformation
            // 
            this.massEditionInvoiceShowOnCreditInformation.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.massEditionInvoiceShowOnCreditInformation.AutoSize = true;
            this.massEditionInvoiceShowOnCreditInformation.Location = new System.Drawing.Point(3, 32);
            this.massEditionInvoiceShowOnCreditInformation.Name = "massEditionInvoiceShowOnCreditInformation";
            this.massEditionInvoiceShowOnCreditInformation.Size = new System.Drawing.Size(117, 13);
            this.massEditionInvoiceShowOnCreditInformation.TabIndex = 2;
            this.massEditionInvoiceShowOnCreditInformation.Text = "On-Credit Information:";
            this.massEditionInvoiceShowOnCreditInformation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // checkBoxInvoiceKeyCardSerial
            // 
            this.checkBoxInvoiceKeyCardSerial.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxInvoiceKeyCardSerial.AutoSize = true;
            this.checkBoxInvoiceKeyCardSerial.Location = new System.Drawing.Point(159, 4);
            this.checkBoxInvoiceKeyCardSerial.Name = "checkBoxInvoiceKeyCardSerial";
            this.checkBoxInvoiceKeyCardSerial.Size = new System.Drawing.Size(111, 17);
            this.checkBoxInvoiceKeyCardSerial.TabIndex = 1;
            this.checkBoxInvoiceKeyCardSerial.Text = "Print on Each Line";
            this.checkBoxInvoiceKeyCardSerial.UseVisualStyleBackColor = true;
            this.checkBoxInvoiceKeyCardSerial.CheckedChanged += new System.EventHandler(this.checkBoxInvoiceKeyCardSerial_CheckedChanged);
            // 
            // tableLayoutHeader
            // 
            this.tableLayoutHeader.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutHeader.ColumnCount = 2;
            this.tableLayoutHeader.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 156F));
            this.tableLayoutHeader.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutHeader.Controls.Add(this.massEditionCompany, 0, 0);
            this.tableLayoutHeader.Controls.Add(this.checkBoxCorporateName, 1, 0);
            this.tableLayoutHeader.Controls.Add(this.checkBoxCompanyAddress, 1, 1);
            this.tableLayoutHeader.Controls.Add(this.checkBoxTaxId, 1, 2);
            this.tableLayoutHeader.Controls.Add(this.massEditionAddressee, 0, 5);
            this.tableLayoutHeader.Controls.Add(this.checkBoxAddressee, 1, 5);
            this.tableLayoutHeader.Controls.Add(this.checkBoxCompanyLogo, 1, 3);
            this.tableLayoutHeader.Controls.Add(this.checkBoxCompanySIRET, 1, 4);
            this.tableLayoutHeader.Controls.Add(this.checkBoxOverwrite, 1, 6);
            this.tableLayoutHeader.Location = new System.Drawing.Point(5, 35);
            this.tableLayoutHeader.Name = "tableLayoutHeader";
            this.tableLayoutHeader.RowCount = 7;
            this.tableLayoutHeader.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutHeader.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutHeader.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutHeader.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutHeader.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutHeader.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.tableLayoutHeader.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutHeader.Size = new System.Drawing.Size(393, 185);
            this.tableLayoutHeader.TabIndex = 1;
            // 
            // massEditionCompany
            // 
            this.massEditionCompany.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.massEditionCompany.AutoSize = true;
            this.massEditionCompany.Location = new System.Drawing.Point(3, 6);
            this.massEditionCompany.Name = "massEditionCompany";
            this.massEditionCompany.Size = new System.Drawing.Size(56, 13);
            this.massEditionCompany.TabIndex = 0;
            this.massEditionCompany.Text = "Company:";
            this.massEditionCompany.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // checkBoxCorporateName
            // 
            this.checkBoxCorporateName.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxCorporateName.AutoSize = true;
            this.checkBoxCorporateName.Location = new System.Drawing.Point(159, 4);
            this.checkBoxCorporateName.Name = "checkBoxCorporateName";
            this.checkBoxCorporateName.Size = new System.Drawing.Size(105, 17);
            this.checkBoxCorporateName.TabIndex = 1;
            this.checkBoxCorporateName.Text = "Corporate Name";
            this.checkBoxCorporateName.UseVisualStyleBackColor = true;
            this.checkBoxCorporateName.CheckedChanged += new System.EventHandler(this.checkBoxCorporateName_CheckedChanged);
            // 
            // checkBoxCompanyAddress
            // 
            this.checkBoxCompanyAddress.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxCompanyAddress.AutoSize = true;
            this.checkBoxCompanyAddress.Location = new System.Drawing.Point(159, 29);
            this.checkBoxCompanyAddress.Name = "checkBoxCompanyAddress";
            this.checkBoxCompanyAddress.Size = new System.Drawing.Size(65, 17);
            this.checkBoxCompanyAddress.TabIndex = 2;
            this.checkBoxCompanyAddress.Text = "Address";
            this.checkBoxCompanyAddress.UseVisualStyleBackColor = true;
            this.checkBoxCompanyAddress.CheckedChanged += new System.EventHandler(this.checkBoxCompanyAddress_CheckedChanged);
            // 
            // checkBoxTaxId
            // 
            this.checkBoxTaxId.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxTaxId.AutoSize = true;
            this.checkBoxTaxId.Location = new System.Drawing.Point(159, 54);
            this.checkBoxTaxId.Name = "checkBoxTaxId";
            this.checkBoxTaxId.Size = new System.Drawing.Size(110, 17);
            this.checkBoxTaxId.TabIndex = 3;
            this.checkBoxTaxId.Text = "Tax Identification";
            this.checkBoxTaxId.UseVisualStyleBackColor = true;
            this.checkBoxTaxId.CheckedChanged += new System.EventHandler(this.checkBoxTaxId_CheckedChanged);
            // 
            // massEditionAddressee
            // 
            this.massEditionAddressee.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.massEditionAddressee.AutoSize = true;
            this.massEditionAddressee.Location = new System.Drawing.Point(3, 131);
            this.massEditionAddressee.Name = "massEditionAddressee";
            this.massEditionAddressee.Size = new System.Drawing.Size(62, 13);
            this.massEditionAddressee.TabIndex = 6;
            this.massEditionAddressee.Text = "Addressee:";
            this.massEditionAddressee.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // checkBoxAddressee
            // 
            this.checkBoxAddressee.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxAddressee.AutoSize = true;
            this.checkBoxAddressee.Location = new System.Drawing.Point(159, 129);
            this.checkBoxAddressee.Name = "checkBoxAddressee";
            this.checkBoxAddressee.Size = new System.Drawing.Size(65, 17);
            this.checkBoxAddressee.TabIndex = 7;
            this.checkBoxAddressee.Text = "Address";
            this.checkBoxAddressee.UseVisualStyleBackColor = true;
            this.checkBoxAddressee.CheckedChanged += new System.EventHandler(this.checkBoxAddressee_CheckedChanged);
            // 
            // checkBoxCompanyLogo
            // 
            this.checkBoxCompanyLogo.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxCompanyLogo.AutoSize = true;
            this.checkBoxCompanyLogo.Location = new System.Drawing.Point(159, 79);
            this.checkBoxCompanyLogo.Name = "checkBoxCompanyLogo";
            this.checkBoxCompanyLogo.Size = new System.Drawing.Size(49, 17);
            this.checkBoxCompanyLogo.TabIndex = 4;
            this.checkBoxCompanyLogo.Text = "Logo";
            this.checkBoxCompanyLogo.UseVisualStyleBackColor = true;
            this.checkBoxCompanyLogo.CheckedChanged += new System.EventHandler(this.checkBoxCompanyLogo_CheckedChanged);
            // 
            // checkBoxCompanySIRET
            // 
            this.checkBoxCompanySIRET.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxCompanySIRET.AutoSize = true;
            this.checkBoxCompanySIRET.Location = new System.Drawing.Point(159, 104);
            this.checkBoxCompanySIRET.Name = "checkBoxCompanySIRET";
            this.checkBoxCompanySIRET.Size = new System.Drawing.Size(55, 17);
            this.checkBoxCompanySIRET.TabIndex = 5;
            this.checkBoxCompanySIRET.Text = "SIRET";
            this.checkBoxCompanySIRET.UseVisualStyleBackColor = true;
            this.checkBoxCompanySIRET.CheckedChanged += new System.EventHandler(this.checkBoxCompanySIRET_CheckedChanged);
            // 
            // checkBoxOverwrite
            // 
            this.checkBoxOverwrite.AutoSize = true;
            this.checkBoxOverwrite.Location = new System.Drawing.Point(159, 153);
            this.checkBoxOverwrite.Name = "checkBoxOverwrite";
            this.checkBoxOverwrite.Size = new System.Drawing.Size(74, 17);
            this.checkBoxOverwrite.TabIndex = 8;
            this.checkBoxOverwrite.Text = "Overwrite";
            this.checkBoxOverwrite.UseVisualStyleBackColor = true;
            this.checkBoxOverwrite.CheckedChanged += new System.EventHandler(this.checkBoxOverwrite_CheckedChanged);
            // 
            // tabPageActionPads
            // 
            this.tabPageActionPads.BackColor = System.Drawing.SystemColors.Control;
            this.tabPageActionPads.Controls.Add(this.tableLayoutPanelActionPads);
            this.tabPageActionPads.Location = new System.Drawing.Point(4, 32);
            this.tabPageActionPads.Name = "tabPageActionPads";
            this.tabPageActionPads.Size = new System.Drawing.Size(829, 462);
            this.tabPageActionPads.TabIndex = 1;
            this.tabPageActionPads.Text = "Action Pads";
            // 
            // tableLayoutPanelActionPads
            // 
            this.tableLayoutPanelActionPads.ColumnCount = 2;
            this.tableLayoutPanelActionPads.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.30157F));
            this.tableLayoutPanelActionPads.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 49.69843F));
            this.tableLayoutPanelActionPads.Controls.Add(this.groupBoxSecondaryActionPads, 1, 0);
            this.tableLayoutPanelActionPads.Controls.Add(this.groupBoxMainActionPads, 0, 0);
            this.tableLayoutPanelActionPads.Dock = System.Windows.Forms.DockStyle.Top;
            this.tableLayoutPanelActionPads.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanelActionPads.Name = "tableLayoutPanelActionPads";
            this.tableLayoutPanelActionPads.RowCount = 2;
            this.tableLayoutPanelActionPads.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 84F));
            this.tableLayoutPanelActionPads.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 71F));
            this.tableLayoutPanelActionPads.Size = new System.Drawing.Size(829, 115);
            this.tableLayoutPanelActionPads.TabIndex = 0;
            // 
            // groupBoxSecondaryActionPads
            // 
            this.groupBoxSecondaryActionPads.Controls.Add(this.oneToOnePadsPayment);
            this.groupBoxSecondaryActionPads.Controls.Add(this.massEditionPadsPayment);
            this.groupBoxSecondaryActionPads.Controls.Add(this.oneToOnePadsFavorite);
            this.groupBoxSecondaryActionPads.Controls.Add(this.massEditionPadsFavorite);
            this.groupBoxSecondaryActionPads.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxSecondaryActionPads.Location = new System.Drawing.Point(420, 3);
            this.groupBoxSecondaryActionPads.Name = "groupBoxSecondaryActionPads";
            this.groupBoxSecondaryActionPads.Size = new System.Drawing.Size(406, 78);
            this.groupBoxSecondaryActionPads.TabIndex = 0;
            this.groupBoxSecondaryActionPads.TabStop = false;
            this.groupBoxSecondaryActionPads.Text = "_secondaryActionPads";
            // 
            // oneToOnePadsPayment
            // 
            this.oneToOnePadsPayment.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOnePadsPayment.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOnePadsPayment.ButtonBrowseImage")));
            this.oneToOnePadsPayment.ButtonBrowseVisible = false;
            this.oneToOnePadsPayment.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOnePadsPayment.ButtonEditImage")));
            this.oneToOnePadsPayment.ButtonEditVisible = false;
            this.oneToOnePadsPayment.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOnePadsPayment.Location = new System.Drawing.Point(153, 47);
            this.oneToOnePadsPayment.Name = "oneToOnePadsPayment";
            this.oneToOnePadsPayment.SelectedObject = null;
            this.oneToOnePadsPayment.Size = new System.Drawing.Size(248, 21);
            this.oneToOnePadsPayment.TabIndex = 3;
            this.oneToOnePadsPayment.WithNullObject = false;
            this.oneToOnePadsPayment.SelectedObjectChanged += new System.EventHandler(this.oneToOnePadsPayment_SelectedObjectChanged);
            // 
            // massEditionPadsPayment
            // 
            this.massEditionPadsPayment.AutoSize = true;
            this.massEditionPadsPayment.Location = new System.Drawing.Point(6, 51);
            this.massEditionPadsPayment.Name = "massEditionPadsPayment";
            this.massEditionPadsPayment.Size = new System.Drawing.Size(62, 13);
            this.massEditionPadsPayment.TabIndex = 2;
            this.massEditionPadsPayment.Text = "_payment :";
            this.massEditionPadsPayment.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // oneToOnePadsFavorite
            // 
            this.oneToOnePadsFavorite.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOnePadsFavorite.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOnePadsFavorite.ButtonBrowseImage")));
            this.oneToOnePadsFavorite.ButtonBrowseVisible = false;
            this.oneToOnePadsFavorite.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOnePadsFavorite.ButtonEditImage")));
            this.oneToOnePadsFavorite.ButtonEditVisible = false;
            this.oneToOnePadsFavorite.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOnePadsFavorite.Location = new System.Drawing.Point(153, 20);
            this.oneToOnePadsFavorite.Name = "oneToOnePadsFavorite";
            this.oneToOnePadsFavorite.SelectedObject = null;
            this.oneToOnePadsFavorite.Size = new System.Drawing.Size(248, 21);
            this.oneToOnePadsFavorite.TabIndex = 1;
            this.oneToOnePadsFavorite.WithNullObject = false;
            this.oneToOnePadsFavorite.SelectedObjectChanged += new System.EventHandler(this.oneToOnePadsFavorite_SelectedObjectChanged);
            // 
            // massEditionPadsFavorite
            // 
            this.massEditionPadsFavorite.AutoSize = true;
            this.massEditionPadsFavorite.Location = new System.Drawing.Point(6, 24);
            this.massEditionPadsFavorite.Name = "massEditionPadsFavorite";
            this.massEditionPadsFavorite.Size = new System.Drawing.Size(52, 13);
            this.massEditionPadsFavorite.TabIndex = 0;
            this.massEditionPadsFavorite.Text = "favorite :";
            this.massEditionPadsFavorite.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // groupBoxMainActionPads
            // 
            this.groupBoxMainActionPads.Controls.Add(this.oneToOnePadsShiftHistory);
            this.groupBoxMainActionPads.Controls.Add(this.massEditionPadsShiftHistory);
            this.groupBoxMainActionPads.Controls.Add(this.massEditionPadsCashDesk);
            this.groupBoxMainActionPads.Controls.Add(this.oneToOnePadsCashDesk);
            this.groupBoxMainActionPads.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxMainActionPads.Location = new System.Drawing.Point(3, 3);
            this.groupBoxMainActionPads.Name = "groupBoxMainActionPads";
            this.groupBoxMainActionPads.Size = new System.Drawing.Size(411, 78);
            this.groupBoxMainActionPads.TabIndex = 1;
            this.groupBoxMainActionPads.TabStop = false;
            this.groupBoxMainActionPads.Text = "_mainActionPads";
            // 
            // oneToOnePadsShiftHistory
            // 
            this.oneToOnePadsShiftHistory.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOnePadsShiftHistory.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOnePadsShiftHistory.ButtonBrowseImage")));
            this.oneToOnePadsShiftHistory.ButtonBrowseVisible = false;
            this.oneToOnePadsShiftHistory.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOnePadsShiftHistory.ButtonEditImage")));
            this.oneToOnePadsShiftHistory.ButtonEditVisible = false;
            this.oneToOnePadsShiftHistory.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOnePadsShiftHistory.Location = new System.Drawing.Point(153, 47);
            this.oneToOnePadsShiftHistory.Name = "oneToOnePadsShiftHistory";
            this.oneToOnePadsShiftHistory.SelectedObject = null;
            this.oneToOnePadsShiftHistory.Size = new System.Drawing.Size(251, 21);
            this.oneToOnePadsShiftHistory.TabIndex = 3;
            this.oneToOnePadsShiftHistory.WithNullObject = false;
            this.oneToOnePadsShiftHistory.SelectedObjectChanged += new System.EventHandler(this.oneToOnePadsShiftHistory_SelectedObjectChanged);
            // 
            // massEditionPadsShiftHistory
            // 
            this.massEditionPadsShiftHistory.AutoSize = true;
            this.massEditionPadsShiftHistory.Location = new System.Drawing.Point(6, 51);
            this.massEditionPadsShiftHistory.Name = "massEditionPadsShiftHistory";
            this.massEditionPadsShiftHistory.Size = new System.Drawing.Size(77, 13);
            this.massEditionPadsShiftHistory.TabIndex = 2;
            this.massEditionPadsShiftHistory.Text = "_shift history :";
            this.massEditionPadsShiftHistory.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // massEditionPadsCashDesk
            // 
            this.massEditionPadsCashDesk.AutoSize = true;
            this.massEditionPadsCashDesk.Location = new System.Drawing.Point(6, 24);
            this.massEditionPadsCashDesk.Name = "massEditionPadsCashDesk";
            this.massEditionPadsCashDesk.Size = new System.Drawing.Size(67, 13);
            this.massEditionPadsCashDesk.TabIndex = 0;
            this.massEditionPadsCashDesk.Text = "_cash desk :";
            this.massEditionPadsCashDesk.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // oneToOnePadsCashDesk
            // 
            this.oneToOnePadsCashDesk.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOnePadsCashDesk.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOnePadsCashDesk.ButtonBrowseImage")));
            this.oneToOnePadsCashDesk.ButtonBrowseVisible = false;
            this.oneToOnePadsCashDesk.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOnePadsCashDesk.ButtonEditImage")));
            this.oneToOnePadsCashDesk.ButtonEditVisible = false;
            this.oneToOnePadsCashDesk.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOnePadsCashDesk.Location = new System.Drawing.Point(153, 20);
            this.oneToOnePadsCashDesk.Name = "oneToOnePadsCashDesk";
            this.oneToOnePadsCashDesk.SelectedObject = null;
            this.oneToOnePadsCashDesk.Size = new System.Drawing.Size(251, 21);
            this.oneToOnePadsCashDesk.TabIndex = 1;
            this.oneToOnePadsCashDesk.WithNullObject = false;
            this.oneToOnePadsCashDesk.SelectedObjectChanged += new System.EventHandler(this.oneToOnePadsCashDesk_SelectedObjectChanged);
            // 
            // tabPageFeatures
            // 
            this.tabPageFeatures.BackColor = System.Drawing.SystemColors.Control;
            this.tabPageFeatures.Controls.Add(this.tableLayoutPanel);
            this.tabPageFeatures.Location = new System.Drawing.Point(4, 32);
            this.tabPageFeatures.Name = "tabPageFeatures";
            this.tabPageFeatures.Size = new System.Drawing.Size(829, 505);
            this.tabPageFeatures.TabIndex = 0;
            this.tabPageFeatures.Text = "Features";
            // 
            // tableLayoutPanel
            // 
            this.tableLayoutPanel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.tableLayoutPanel.BackColor = System.Drawing.SystemColors.Control;
            this.tableLayoutPanel.ColumnCount = 2;
            this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel.Controls.Add(this.groupBoxRefund, 0, 7);
            this.tableLayoutPanel.Controls.Add(this.groupBoxOwner, 0, 0);
            this.tableLayoutPanel.Controls.Add(this.groupBoxFavorites, 0, 1);
            this.tableLayoutPanel.Controls.Add(this.groupBoxValidityStartDate, 0, 4);
            this.tableLayoutPanel.Controls.Add(this.groupBoxQuantity, 1, 0);
            this.tableLayoutPanel.Controls.Add(this.groupBoxTicketIssuing, 1, 1);
            this.tableLayoutPanel.Controls.Add(this.groupBoxShift, 1, 3);
            this.tableLayoutPanel.Controls.Add(this.groupBoxCancellation, 1, 4);
            this.tableLayoutPanel.Controls.Add(this.groupBoxRideHistory, 1, 5);
            this.tableLayoutPanel.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel.Name = "tableLayoutPanel";
            this.tableLayoutPanel.RowCount = 9;
            this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 48F));
            this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37F));
            this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37F));
            this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45F));
            this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 53F));
            this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 61F));
            this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8F));
            this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 165F));
            this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanel.Size = new System.Drawing.Size(826, 427);
            this.tableLayoutPanel.TabIndex = 0;
            // 
            // groupBoxRefund
            // 
            this.groupBoxRefund.Controls.Add(this.massEditionAutomaticRefund);
            this.groupBoxRefund.Controls.Add(this.checkBoxAutoRefund);
            this.groupBoxRefund.Location = new System.Drawing.Point(3, 292);
            this.groupBoxRefund.Name = "groupBoxRefund";
            this.groupBoxRefund.Size = new System.Drawing.Size(407, 41);
            this.groupBoxRefund.TabIndex = 3;
            this.groupBoxRefund.TabStop = false;
            this.groupBoxRefund.Text = "Payment";
            // 
            // massEditionAutomaticRefund
            // 
            this.massEditionAutomaticRefund.AutoSize = true;
            this.massEditionAutomaticRefund.Location = new System.Drawing.Point(5, 21);
            this.massEditionAutomaticRefund.Name = "massEditionAutomaticRefund";
            this.massEditionAutomaticRefund.Size = new System.Drawing.Size(97, 13);
            this.massEditionAutomaticRefund.TabIndex = 0;
            this.massEditionAutomaticRefund.Text = "Automatic Refund:";
            this.massEditionAutomaticRefund.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // checkBoxAutoRefund
            // 
            this.checkBoxAutoRefund.AutoSize = true;
            this.checkBoxAutoRefund.Location = new System.Drawing.Point(161, 19);
            this.checkBoxAutoRefund.Name = "checkBoxAutoRefund";
            this.checkBoxAutoRefund.Size = new System.Drawing.Size(65, 17);
            this.checkBoxAutoRefund.TabIndex = 1;
            this.checkBoxAutoRefund.Text = "By Cash";
            this.checkBoxAutoRefund.UseVisualStyleBackColor = true;
            this.checkBoxAutoRefund.CheckedChanged += new System.EventHandler(this.checkBoxAutoRefund_CheckedChanged);
            // 
            // groupBoxOwner
            // 
            this.groupBoxOwner.Controls.Add(this.mandatoryPanel);
            this.groupBoxOwner.Controls.Add(this.labelOwner);
            this.groupBoxOwner.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxOwner.Location = new System.Drawing.Point(3, 3);
            this.groupBoxOwner.Name = "groupBoxOwner";
            this.groupBoxOwner.Size = new System.Drawing.Size(407, 42);
            this.groupBoxOwner.TabIndex = 0;
            this.groupBoxOwner.TabStop = false;
            this.groupBoxOwner.Text = "Owner";
            this.groupBoxOwner.Layout += new System.Windows.Forms.LayoutEventHandler(this.groupBoxOwner_Layout);
            this.groupBoxOwner.Resize += new System.EventHandler(this.groupBoxOwner_Resize);
            // 
            // mandatoryPanel
            // 
            this.mandatoryPanel.AutoSize = true;
            this.mandatoryPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.mandatoryPanel.Controls.Add(this.oneToOneOwner);
            this.mandatoryPanel.Location = new System.Drawing.Point(159, 15);
            this.mandatoryPanel.Name = "mandatoryPanel";
            this.mandatoryPanel.Padding = new System.Windows.Forms.Padding(2);
            this.mandatoryPanel.Size = new System.Drawing.Size(241, 25);
            this.mandatoryPanel.TabIndex = 1;
            // 
            // oneToOneOwner
            // 
            this.oneToOneOwner.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneOwner.ButtonBrowseImage")));
            this.oneToOneOwner.ButtonBrowseVisible = false;
            this.oneToOneOwner.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneOwner.ButtonEditImage")));
            this.oneToOneOwner.ButtonEditVisible = false;
            this.oneToOneOwner.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOneOwner.Location = new System.Drawing.Point(2, 2);
            this.oneToOneOwner.Margin = new System.Windows.Forms.Padding(0);
            this.oneToOneOwner.Name = "oneToOneOwner";
            this.oneToOneOwner.SelectedObject = null;
            this.oneToOneOwner.Size = new System.Drawing.Size(237, 21);
            this.oneToOneOwner.TabIndex = 0;
            this.oneToOneOwner.WithNullObject = false;
            this.oneToOneOwner.SelectedObjectChanged += new System.EventHandler(this.oneToOneOwner_SelectedObjectChanged);
            // 
            // labelOwner
            // 
            this.labelOwner.AutoSize = true;
            this.labelOwner.Location = new System.Drawing.Point(5, 21);
            this.labelOwner.Name = "labelOwner";
            this.labelOwner.Size = new System.Drawing.Size(46, 13);
            this.labelOwner.TabIndex = 0;
            this.labelOwner.Text = "Owner :";
            this.labelOwner.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // groupBoxFavorites
            // 
            this.groupBoxFavorites.Controls.Add(this.oneToOnePayment);
            this.groupBoxFavorites.Controls.Add(this.oneToOneProduct);
            this.groupBoxFavorites.Controls.Add(this.massEditionPayment);
            this.groupBoxFavorites.Controls.Add(this.oneToOnePriceCategory);
            this.groupBoxFavorites.Controls.Add(this.massEditionProduct);
            this.groupBoxFavorites.Controls.Add(this.massEditionPriceCat);
            this.groupBoxFavorites.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxFavorites.Location = new System.Drawing.Point(3, 51);
            this.groupBoxFavorites.Name = "groupBoxFavorites";
            this.tableLayoutPanel.SetRowSpan(this.groupBoxFavorites, 3);
            this.groupBoxFavorites.Size = new System.Drawing.Size(407, 113);
            this.groupBoxFavorites.TabIndex = 1;
            this.groupBoxFavorites.TabStop = false;
            this.groupBoxFavorites.Text = "Favorites";
            // 
            // oneToOnePayment
            // 
            this.oneToOnePayment.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOnePayment.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOnePayment.ButtonBrowseImage")));
            this.oneToOnePayment.ButtonBrowseVisible = false;
            this.oneToOnePayment.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOnePayment.ButtonEditImage")));
            this.oneToOnePayment.ButtonEditVisible = false;
            this.oneToOnePayment.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOnePayment.Location = new System.Drawing.Point(159, 79);
            this.oneToOnePayment.Name = "oneToOnePayment";
            this.oneToOnePayment.SelectedObject = null;
            this.oneToOnePayment.Size = new System.Drawing.Size(237, 21);
            this.oneToOnePayment.Sorted = false;
            this.oneToOnePayment.TabIndex = 5;
            this.oneToOnePayment.WithNullObject = false;
            this.oneToOnePayment.SelectedObjectChanged += new System.EventHandler(this.oneToOnePayment_SelectedObjectChanged);
            this.oneToOnePayment.EnabledChanged += new System.EventHandler(this.oneToOnePayment_EnabledChanged);
            // 
            // oneToOneProduct
            // 
            this.oneToOneProduct.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOneProduct.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneProduct.ButtonBrowseImage")));
            this.oneToOneProduct.ButtonBrowseVisible = false;
            this.oneToOneProduct.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneProduct.ButtonEditImage")));
            this.oneToOneProduct.ButtonEditVisible = false;
            this.oneToOneProduct.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOneProduct.Location = new System.Drawing.Point(161, 44);
            this.oneToOneProduct.Name = "oneToOneProduct";
            this.oneToOneProduct.SelectedObject = null;
            this.oneToOneProduct.Size = new System.Drawing.Size(237, 21);
            this.oneToOneProduct.Sorted = false;
            this.oneToOneProduct.TabIndex = 3;
            this.oneToOneProduct.WithNullObject = false;
            this.oneToOneProduct.SelectedObjectChanged += new System.EventHandler(this.oneToOneProduct_SelectedObjectChanged);
            // 
            // massEditionPayment
            // 
            this.massEditionPayment.AutoSize = true;
            this.massEditionPayment.Location = new System.Drawing.Point(6, 79);
            this.massEditionPayment.Name = "massEditionPayment";
            this.massEditionPayment.Size = new System.Drawing.Size(91, 13);
            this.massEditionPayment.TabIndex = 4;
            this.massEditionPayment.Text = "Default Payment:";
            this.massEditionPayment.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // oneToOnePriceCategory
            // 
            this.oneToOnePriceCategory.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOnePriceCategory.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOnePriceCategory.ButtonBrowseImage")));
            this.oneToOnePriceCategory.ButtonBrowseVisible = false;
            this.oneToOnePriceCategory.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOnePriceCategory.ButtonEditImage")));
            this.oneToOnePriceCategory.ButtonEditVisible = false;
            this.oneToOnePriceCategory.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOnePriceCategory.Location = new System.Drawing.Point(161, 17);
            this.oneToOnePriceCategory.Name = "oneToOnePriceCategory";
            this.oneToOnePriceCategory.SelectedObject = null;
            this.oneToOnePriceCategory.Size = new System.Drawing.Size(237, 21);
            this.oneToOnePriceCategory.Sorted = false;
            this.oneToOnePriceCategory.TabIndex = 1;
            this.oneToOnePriceCategory.WithNullObject = false;
            this.oneToOnePriceCategory.SelectedObjectChanged += new System.EventHandler(this.oneToOnePriceCategory_SelectedObjectChanged);
            this.oneToOnePriceCategory.EnabledChanged += new System.EventHandler(this.oneToOnePriceCategory_EnabledChanged);
            // 
            // massEditionProduct
            // 
            this.massEditionProduct.AutoSize = true;
            this.massEditionProduct.Location = new System.Drawing.Point(5, 48);
            this.massEditionProduct.Name = "massEditionProduct";
            this.massEditionProduct.Size = new System.Drawing.Size(51, 13);
            this.massEditionProduct.TabIndex = 2;
            this.massEditionProduct.Text = "Product :";
            this.massEditionProduct.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // massEditionPriceCat
            // 
            this.massEditionPriceCat.AutoSize = true;
            this.massEditionPriceCat.Location = new System.Drawing.Point(5, 21);
            this.massEditionPriceCat.Name = "massEditionPriceCat";
            this.massEditionPriceCat.Size = new System.Drawing.Size(83, 13);
            this.massEditionPriceCat.TabIndex = 0;
            this.massEditionPriceCat.Text = "Price category :";
            this.massEditionPriceCat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // groupBoxValidityStartDate
            // 
            this.groupBoxValidityStartDate.Controls.Add(this.oneToOneDayChangePreference);
            this.groupBoxValidityStartDate.Controls.Add(this.dateTimePickerDayChangeTime);
            this.groupBoxValidityStartDate.Controls.Add(this.checkBoxDepot);
            this.groupBoxValidityStartDate.Controls.Add(this.oneToOneBeginningOfTransactionAction);
            this.groupBoxValidityStartDate.Controls.Add(this.massEditionBeginningOfTransactionAction);
            this.groupBoxValidityStartDate.Controls.Add(this.massEditionDayChange);
            this.groupBoxValidityStartDate.Controls.Add(this.massEditionDepot);
            this.groupBoxValidityStartDate.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxValidityStartDate.Location = new System.Drawing.Point(3, 170);
            this.groupBoxValidityStartDate.Name = "groupBoxValidityStartDate";
            this.tableLayoutPanel.SetRowSpan(this.groupBoxValidityStartDate, 3);
            this.groupBoxValidityStartDate.Size = new System.Drawing.Size(407, 116);
            this.groupBoxValidityStartDate.TabIndex = 2;
            this.groupBoxValidityStartDate.TabStop = false;
            this.groupBoxValidityStartDate.Text = "Validity Start Date";
            // 
            // oneToOneDayChangePreference
            // 
            this.oneToOneDayChangePreference.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOneDayChangePreference.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneDayChangePreference.ButtonBrowseImage")));
            this.oneToOneDayChangePreference.ButtonBrowseVisible = false;
            this.oneToOneDayChangePreference.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneDayChangePreference.ButtonEditImage")));
            this.oneToOneDayChangePreference.ButtonEditVisible = false;
            this.oneToOneDayChangePreference.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOneDayChangePreference.Location = new System.Drawing.Point(161, 75);
            this.oneToOneDayChangePreference.Name = "oneToOneDayChangePreference";
            this.oneToOneDayChangePreference.SelectedObject = null;
            this.oneToOneDayChangePreference.Size = new System.Drawing.Size(154, 21);
            this.oneToOneDayChangePreference.TabIndex = 5;
            this.oneToOneDayChangePreference.WithNullObject = false;
            this.oneToOneDayChangePreference.SelectedObjectChanged += new System.EventHandler(this.oneToOneDayChangePreference_SelectedObjectChanged);
            this.oneToOneDayChangePreference.EnabledChanged += new System.EventHandler(this.oneToOneDayChangePreference_EnabledChanged);
            // 
            // dateTimePickerDayChangeTime
            // 
            this.dateTimePickerDayChangeTime.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.dateTimePickerDayChangeTime.CustomFormat = "HH:mm:ss";
            this.dateTimePickerDayChangeTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.dateTimePickerDayChangeTime.Location = new System.Drawing.Point(321, 75);
            this.dateTimePickerDayChangeTime.Name = "dateTimePickerDayChangeTime";
            this.dateTimePickerDayChangeTime.ShowUpDown = true;
            this.dateTimePickerDayChangeTime.Size = new System.Drawing.Size(77, 21);
            this.dateTimePickerDayChangeTime.TabIndex = 6;
            this.dateTimePickerDayChangeTime.ValueChanged += new System.EventHandler(this.dateTimePickerDayChangeTime_ValueChanged);
            // 
            // checkBoxDepot
            // 
            this.checkBoxDepot.AutoSize = true;
            this.checkBoxDepot.Location = new System.Drawing.Point(161, 19);
            this.checkBoxDepot.Name = "checkBoxDepot";
            this.checkBoxDepot.Size = new System.Drawing.Size(112, 17);
            this.checkBoxDepot.TabIndex = 1;
            this.checkBoxDepot.Text = "Set as Preference";
            this.checkBoxDepot.UseVisualStyleBackColor = true;
            this.checkBoxDepot.CheckedChanged += new System.EventHandler(this.checkBoxDepot_CheckedChanged);
            // 
            // oneToOneBeginningOfTransactionAction
            // 
            this.oneToOneBeginningOfTransactionAction.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOneBeginningOfTransactionAction.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneBeginningOfTransactionAction.ButtonBrowseImage")));
            this.oneToOneBeginningOfTransactionAction.ButtonBrowseVisible = false;
            this.oneToOneBeginningOfTransactionAction.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneBeginningOfTransactionAction.ButtonEditImage")));
            this.oneToOneBeginningOfTransactionAction.ButtonEditVisible = false;
            this.oneToOneBeginningOfTransactionAction.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOneBeginningOfTransactionAction.Location = new System.Drawing.Point(161, 46);
            this.oneToOneBeginningOfTransactionAction.Name = "oneToOneBeginningOfTransactionAction";
            this.oneToOneBeginningOfTransactionAction.SelectedObject = null;
            this.oneToOneBeginningOfTransactionAction.Size = new System.Drawing.Size(237, 21);
            this.oneToOneBeginningOfTransactionAction.TabIndex = 3;
            this.oneToOneBeginningOfTransactionAction.WithNullObject = false;
            this.oneToOneBeginningOfTransactionAction.SelectedObjectChanged += new System.EventHandler(this.oneToOneBeginningOfTransaction_SelectedObjectChanged);
            // 
            // massEditionBeginningOfTransactionAction
            // 
            this.massEditionBeginningOfTransactionAction.AutoSize = true;
            this.massEditionBeginningOfTransactionAction.Location = new System.Drawing.Point(5, 50);
            this.massEditionBeginningOfTransactionAction.Name = "massEditionBeginningOfTransactionAction";
            this.massEditionBeginningOfTransactionAction.Size = new System.Drawing.Size(129, 13);
            this.massEditionBeginningOfTransactionAction.TabIndex = 2;
            this.massEditionBeginningOfTransactionAction.Text = "Beginning of Transaction:";
            this.massEditionBeginningOfTransactionAction.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // massEditionDayChange
            // 
            this.massEditionDayChange.AutoSize = true;
            this.massEditionDayChange.Location = new System.Drawing.Point(5, 79);
            this.massEditionDayChange.Name = "massEditionDayChange";
            this.massEditionDayChange.Size = new System.Drawing.Size(70, 13);
            this.massEditionDayChange.TabIndex = 4;
            this.massEditionDayChange.Text = "Day Change:";
            this.massEditionDayChange.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // massEditionDepot
            // 
            this.massEditionDepot.AutoSize = true;
            this.massEditionDepot.Location = new System.Drawing.Point(5, 21);
            this.massEditionDepot.Name = "massEditionDepot";
            this.massEditionDepot.Size = new System.Drawing.Size(40, 13);
            this.massEditionDepot.TabIndex = 0;
            this.massEditionDepot.Text = "Depot:";
            this.massEditionDepot.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // groupBoxQuantity
            // 
            this.groupBoxQuantity.Controls.Add(this.massEditionQtyValidation);
            this.groupBoxQuantity.Controls.Add(this.numericBoxQuantityValidation);
            this.groupBoxQuantity.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxQuantity.Location = new System.Drawing.Point(416, 3);
            this.groupBoxQuantity.Name = "groupBoxQuantity";
            this.groupBoxQuantity.Size = new System.Drawing.Size(407, 42);
            this.groupBoxQuantity.TabIndex = 4;
            this.groupBoxQuantity.TabStop = false;
            this.groupBoxQuantity.Text = "Quantity validation";
            // 
            // massEditionQtyValidation
            // 
            this.massEditionQtyValidation.AutoSize = true;
            this.massEditionQtyValidation.Location = new System.Drawing.Point(5, 21);
            this.massEditionQtyValidation.Name = "massEditionQtyValidation";
            this.massEditionQtyValidation.Size = new System.Drawing.Size(105, 13);
            this.massEditionQtyValidation.TabIndex = 0;
            this.massEditionQtyValidation.Text = "Quantity validation :";
            this.massEditionQtyValidation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // numericBoxQuantityValidation
            // 
            this.numericBoxQuantityValidation.Location = new System.Drawing.Point(161, 17);
            this.numericBoxQuantityValidation.Name = "numericBoxQuantityValidation";
            this.numericBoxQuantityValidation.Size = new System.Drawing.Size(77, 21);
            this.numericBoxQuantityValidation.TabIndex = 1;
            this.numericBoxQuantityValidation.Text = "0";
            this.numericBoxQuantityValidation.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.numericBoxQuantityValidation.Value = 0D;
            this.numericBoxQuantityValidation.ValueChanged += new System.EventHandler(this.numericBoxQuantityValidation_ValueChanged);
            // 
            // groupBoxTicketIssuing
            // 
            this.groupBoxTicketIssuing.Controls.Add(this.massEditionDuplicateTicket);
            this.groupBoxTicketIssuing.Controls.Add(this.checkBoxDuplicateTicket);
            this.groupBoxTicketIssuing.Controls.Add(this.massEditionImmediateTicket);
            this.groupBoxTicketIssuing.Controls.Add(this.checkBoxImmediatTicket);
            this.groupBoxTicketIssuing.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxTicketIssuing.Location = new System.Drawing.Point(416, 51);
            this.groupBoxTicketIssuing.Name = "groupBoxTicketIssuing";
            this.tableLayoutPanel.SetRowSpan(this.groupBoxTicketIssuing, 2);
            this.groupBoxTicketIssuing.Size = new System.Drawing.Size(407, 68);
            this.groupBoxTicketIssuing.TabIndex = 5;
            this.groupBoxTicketIssuing.TabStop = false;
            this.groupBoxTicketIssuing.Text = "TicketIssuing";
            // 
            // massEditionDuplicateTicket
            // 
            this.massEditionDuplicateTicket.AutoSize = true;
            this.massEditionDuplicateTicket.Location = new System.Drawing.Point(5, 48);
            this.massEditionDuplicateTicket.Name = "massEditionDuplicateTicket";
            this.massEditionDuplicateTicket.Size = new System.Drawing.Size(86, 13);
            this.massEditionDuplicateTicket.TabIndex = 2;
            this.massEditionDuplicateTicket.Text = "Duplicate Ticket:";
            this.massEditionDuplicateTicket.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // checkBoxDuplicateTicket
            // 
            this.checkBoxDuplicateTicket.AutoSize = true;
            this.checkBoxDuplicateTicket.Location = new System.Drawing.Point(165, 47);
            this.checkBoxDuplicateTicket.Name = "checkBoxDuplicateTicket";
            this.checkBoxDuplicateTicket.Size = new System.Drawing.Size(117, 17);
            this.checkBoxDuplicateTicket.TabIndex = 3;
            this.checkBoxDuplicateTicket.Text = "After End of Series";
            this.checkBoxDuplicateTicket.UseVisualStyleBackColor = true;
            this.checkBoxDuplicateTicket.CheckedChanged += new System.EventHandler(this.checkBoxDuplicateTicket_CheckedChanged);
            // 
            // massEditionImmediateTicket
            // 
            this.massEditionImmediateTicket.AutoSize = true;
            this.massEditionImmediateTicket.Location = new System.Drawing.Point(5, 21);
            this.massEditionImmediateTicket.Name = "massEditionImmediateTicket";
            this.massEditionImmediateTicket.Size = new System.Drawing.Size(45, 13);
            this.massEditionImmediateTicket.TabIndex = 0;
            this.massEditionImmediateTicket.Text = "Issuing:";
            this.massEditionImmediateTicket.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // checkBoxImmediatTicket
            // 
            this.checkBoxImmediatTicket.AutoSize = true;
            this.checkBoxImmediatTicket.Location = new System.Drawing.Point(165, 20);
            this.checkBoxImmediatTicket.Name = "checkBoxImmediatTicket";
            this.checkBoxImmediatTicket.Size = new System.Drawing.Size(111, 17);
            this.checkBoxImmediatTicket.TabIndex = 1;
            this.checkBoxImmediatTicket.Text = "Start Immediately";
            this.checkBoxImmediatTicket.UseVisualStyleBackColor = true;
            this.checkBoxImmediatTicket.CheckedChanged += new System.EventHandler(this.checkBoxImmediatTicket_CheckedChanged);
            // 
            // groupBoxShift
            // 
            this.groupBoxShift.Controls.Add(this.massEditionTurnoverDisplay);
            this.groupBoxShift.Controls.Add(this.checkBoxTurnoverDisplay);
            this.groupBoxShift.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxShift.Location = new System.Drawing.Point(416, 125);
            this.groupBoxShift.Name = "groupBoxShift";
            this.groupBoxShift.Size = new System.Drawing.Size(407, 39);
            this.groupBoxShift.TabIndex = 6;
            this.groupBoxShift.TabStop = false;
            this.groupBoxShift.Text = "Shift";
            // 
            // massEditionTurnoverDisplay
            // 
            this.massEditionTurnoverDisplay.AutoSize = true;
            this.massEditionTurnoverDisplay.Location = new System.Drawing.Point(5, 21);
            this.massEditionTurnoverDisplay.Name = "massEditionTurnoverDisplay";
            this.massEditionTurnoverDisplay.Size = new System.Drawing.Size(55, 13);
            this.massEditionTurnoverDisplay.TabIndex = 0;
            this.massEditionTurnoverDisplay.Text = "Turnover:";
            this.massEditionTurnoverDisplay.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // checkBoxTurnoverDisplay
            // 
            this.checkBoxTurnoverDisplay.AutoSize = true;
            this.checkBoxTurnoverDisplay.Location = new System.Drawing.Point(165, 20);
            this.checkBoxTurnoverDisplay.Name = "checkBoxTurnoverDisplay";
            this.checkBoxTurnoverDisplay.Size = new System.Drawing.Size(124, 17);
            this.checkBoxTurnoverDisplay.TabIndex = 1;
            this.checkBoxTurnoverDisplay.Text = "Display in Cash Desk";
            this.checkBoxTurnoverDisplay.UseVisualStyleBackColor = true;
            this.checkBoxTurnoverDisplay.CheckedChanged += new System.EventHandler(this.checkBoxTurnoverDisplay_CheckedChanged);
            // 
            // groupBoxCancellation
            // 
            this.groupBoxCancellation.Controls.Add(this.dateTimePickerCancellationPeriod);
            this.groupBoxCancellation.Controls.Add(this.massEditionPeriod);
            this.groupBoxCancellation.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxCancellation.Location = new System.Drawing.Point(416, 170);
            this.groupBoxCancellation.Name = "groupBoxCancellation";
            this.groupBoxCancellation.Size = new System.Drawing.Size(407, 47);
            this.groupBoxCancellation.TabIndex = 7;
            this.groupBoxCancellation.TabStop = false;
            this.groupBoxCancellation.Text = "Cancellation";
            // 
            // dateTimePickerCancellationPeriod
            // 
            this.dateTimePickerCancellationPeriod.CustomFormat = "HH:mm:ss";
            this.dateTimePickerCancellationPeriod.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.dateTimePickerCancellationPeriod.Location = new System.Drawing.Point(161, 17);
            this.dateTimePickerCancellationPeriod.Name = "dateTimePickerCancellationPeriod";
            this.dateTimePickerCancellationPeriod.ShowUpDown = true;
            this.dateTimePickerCancellationPeriod.Size = new System.Drawing.Size(77, 21);
            this.dateTimePickerCancellationPeriod.TabIndex = 1;
            this.dateTimePickerCancellationPeriod.ValueChanged += new System.EventHandler(this.dateTimePickerCancellationPeriod_ValueChanged);
            // 
            // massEditionPeriod
            // 
            this.massEditionPeriod.AutoSize = true;
            this.massEditionPeriod.Location = new System.Drawing.Point(5, 21);
            this.massEditionPeriod.Name = "massEditionPeriod";
            this.massEditionPeriod.Size = new System.Drawing.Size(44, 13);
            this.massEditionPeriod.TabIndex = 0;
            this.massEditionPeriod.Text = "Period :";
            this.massEditionPeriod.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // groupBoxRideHistory
            // 
            this.groupBoxRideHistory.Controls.Add(this.massEditionRideStartDate);
            this.groupBoxRideHistory.Controls.Add(this.dateTimePickerStartRide);
            this.groupBoxRideHistory.Location = new System.Drawing.Point(416, 223);
            this.groupBoxRideHistory.Name = "groupBoxRideHistory";
            this.groupBoxRideHistory.Size = new System.Drawing.Size(407, 55);
            this.groupBoxRideHistory.TabIndex = 8;
            this.groupBoxRideHistory.TabStop = false;
            this.groupBoxRideHistory.Text = "RideHistory";
            // 
            // massEditionRideStartDate
            // 
            this.massEditionRideStartDate.AutoSize = true;
            this.massEditionRideStartDate.Location = new System.Drawing.Point(5, 28);
            this.massEditionRideStartDate.Name = "massEditionRideStartDate";
            this.massEditionRideStartDate.Size = new System.Drawing.Size(58, 13);
            this.massEditionRideStartDate.TabIndex = 2;
            this.massEditionRideStartDate.Text = "StartDate:";
            this.massEditionRideStartDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // dateTimePickerStartRide
            // 
            this.dateTimePickerStartRide.Location = new System.Drawing.Point(123, 22);
            this.dateTimePickerStartRide.MinDate = new System.DateTime(2000, 1, 1, 0, 0, 0, 0);
            this.dateTimePickerStartRide.Name = "dateTimePickerStartRide";
            this.dateTimePickerStartRide.Size = new System.Drawing.Size(200, 21);
            this.dateTimePickerStartRide.TabIndex = 1;
            this.dateTimePickerStartRide.Value = new System.DateTime(2016, 6, 23, 9, 52, 43, 0);
            this.dateTimePickerStartRide.ValueChanged += new System.EventHandler(this.dateTimeStartRideDate_ValueChanged);
            // 
            // tabControl
            // 
            this.tabControl.Controls.Add(this.tabPageFeatures);
            this.tabControl.Controls.Add(this.tabPageActionPads);
            this.tabControl.Controls.Add(this.tabPageDeliveryNote);
            this.tabControl.Controls.Add(this.tabPageB2B);
            this.tabControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControl.Location = new System.Drawing.Point(0, 0);
            this.tabControl.Name = "tabControl";
            this.tabControl.Padding = new System.Drawing.Point(20, 8);
            this.tabControl.SelectedIndex = 0;
            this.tabControl.Size = new System.Drawing.Size(837, 541);
            this.tabControl.TabIndex = 0;
            // 
            // massEditionSDeliveryMode
            // 
            this.massEditionSDeliveryMode.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.massEditionSDeliveryMode.AutoSize = true;
            this.massEditionSDeliveryMode.Location = new System.Drawing.Point(3, 6);
            this.massEditionSDeliveryMode.Name = "massEditionSDeliveryMode";
            this.massEditionSDeliveryMode.Size = new System.Drawing.Size(79, 13);
            this.massEditionSDeliveryMode.TabIndex = 0;
            this.massEditionSDeliveryMode.Text = "Delivery Mode:";
            this.massEditionSDeliveryMode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // massEditionSConfirmation
            // 
            this.massEditionSConfirmation.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.massEditionSConfirmation.AutoSize = true;
            this.massEditionSConfirmation.Location = new System.Drawing.Point(3, 31);
            this.massEditionSConfirmation.Name = "massEditionSConfirmation";
            this.massEditionSConfirmation.Size = new System.Drawing.Size(72, 13);
            this.massEditionSConfirmation.TabIndex = 2;
            this.massEditionSConfirmation.Text = "Confirmation:";
            this.massEditionSConfirmation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // oneToOneSDeliveryMode
            // 
            this.oneToOneSDeliveryMode.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOneSDeliveryMode.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationSDeliveryMode.ButtonBrowseImage")));
            this.oneToOneSDeliveryMode.ButtonBrowseVisible = false;
            this.oneToOneSDeliveryMode.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationSDeliveryMode.ButtonEditImage")));
            this.oneToOneSDeliveryMode.ButtonEditVisible = false;
            this.oneToOneSDeliveryMode.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOneSDeliveryMode.Location = new System.Drawing.Point(159, 3);
            this.oneToOneSDeliveryMode.Name = "oneToOneRelationSDeliveryMode";
            this.oneToOneSDeliveryMode.SelectedObject = null;
            this.oneToOneSDeliveryMode.Size = new System.Drawing.Size(231, 21);
            this.oneToOneSDeliveryMode.Sorted = false;
            this.oneToOneSDeliveryMode.TabIndex = 1;
            this.oneToOneSDeliveryMode.WithNullObject = false;
            this.oneToOneSDeliveryMode.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationSDeliveryMode_SelectedObjectChanged);
            // 
            // checkBoxSConfirmation
            // 
            this.checkBoxSConfirmation.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxSConfirmation.AutoSize = true;
            this.checkBoxSConfirmation.Location = new System.Drawing.Point(159, 29);
            this.checkBoxSConfirmation.Name = "checkBoxSConfirmation";
            this.checkBoxSConfirmation.Size = new System.Drawing.Size(43, 17);
            this.checkBoxSConfirmation.TabIndex = 3;
            this.checkBoxSConfirmation.Text = "Yes";
            this.checkBoxSConfirmation.UseVisualStyleBackColor = true;
            this.checkBoxSConfirmation.CheckedChanged += new System.EventHandler(this.checkBoxSInvoiceConfirmation_CheckedChanged);
            // 
            // massEditionDeliveryMode
            // 
            this.massEditionDeliveryMode.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.massEditionDeliveryMode.AutoSize = true;
            this.massEditionDeliveryMode.Location = new System.Drawing.Point(3, 6);
            this.massEditionDeliveryMode.Name = "massEditionDeliveryMode";
            this.massEditionDeliveryMode.Size = new System.Drawing.Size(79, 13);
            this.massEditionDeliveryMode.TabIndex = 0;
            this.massEditionDeliveryMode.Text = "Delivery Mode:";
            this.massEditionDeliveryMode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // massEditionConfirmation
            // 
            this.massEditionConfirmation.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.massEditionConfirmation.AutoSize = true;
            this.massEditionConfirmation.Location = new System.Drawing.Point(3, 31);
            this.massEditionConfirmation.Name = "massEditionConfirmation";
            this.massEditionConfirmation.Size = new System.Drawing.Size(72, 13);
            this.massEditionConfirmation.TabIndex = 2;
            this.massEditionConfirmation.Text = "Confirmation:";
            this.massEditionConfirmation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // oneToOneDeliveryMode
            // 
            this.oneToOneDeliveryMode.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOneDeliveryMode.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationDeliveryMode.ButtonBrowseImage")));
            this.oneToOneDeliveryMode.ButtonBrowseVisible = false;
            this.oneToOneDeliveryMode.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationDeliveryMode.ButtonEditImage")));
            this.oneToOneDeliveryMode.ButtonEditVisible = false;
            this.oneToOneDeliveryMode.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOneDeliveryMode.Location = new System.Drawing.Point(159, 3);
            this.oneToOneDeliveryMode.Name = "oneToOneRelationDeliveryMode";
            this.oneToOneDeliveryMode.SelectedObject = null;
            this.oneToOneDeliveryMode.Size = new System.Drawing.Size(231, 21);
            this.oneToOneDeliveryMode.Sorted = false;
            this.oneToOneDeliveryMode.TabIndex = 1;
            this.oneToOneDeliveryMode.WithNullObject = false;
            this.oneToOneDeliveryMode.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationDeliveryMode_SelectedObjectChanged);
            // 
            // checkBoxConfirmation
            // 
            this.checkBoxConfirmation.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.checkBoxConfirmation.AutoSize = true;
            this.checkBoxConfirmation.Location = new System.Drawing.Point(159, 29);
            this.checkBoxConfirmation.Name = "checkBoxConfirmation";
            this.checkBoxConfirmation.Size = new System.Drawing.Size(43, 17);
            this.checkBoxConfirmation.TabIndex = 3;
            this.checkBoxConfirmation.Text = "Yes";
            this.checkBoxConfirmation.UseVisualStyleBackColor = true;
            this.checkBoxConfirmation.CheckedChanged += new System.EventHandler(this.checkBoxInvoiceConfirmation_CheckedChanged);
            // 
            // PropertySheetPreference
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Name = "PropertySheetPreference";
            this.Size = new System.Drawing.Size(837, 575);
            this.Load += new System.EventHandler(this.PropertySheetPreference_Load);
            this.panelUserControl.ResumeLayout(false);
            this.tabPageB2B.ResumeLayout(false);
            this.tableLayoutPanelB2B.ResumeLayout(false);
            this.groupBoxFavoritesB2B.ResumeLayout(false);
            this.groupBoxFavoritesB2B.PerformLayout();
            this.tabPageDeliveryNote.ResumeLayout(false);
            this.tableLayoutInvoice.ResumeLayout(false);
            this.groupBoxSmallInvoice.ResumeLayout(false);
            this.groupBoxSmallInvoice.PerformLayout();
            this.tableLayoutSProduction.ResumeLayout(false);
            this.tableLayoutSProduction.PerformLayout();
            this.panelSNumberOfCopy.ResumeLayout(false);
            this.panelSNumberOfCopy.PerformLayout();
            this.tableLayoutSDetail.ResumeLayout(false);
            this.tableLayoutSDetail.PerformLayout();
            this.tableLayoutSHeader.ResumeLayout(false);
            this.tableLayoutSHeader.PerformLayout();
            this.groupBoxInvoice.ResumeLayout(false);
            this.groupBoxInvoice.PerformLayout();
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            this.panelNumberOfCopy.ResumeLayout(false);
            this.panelNumberOfCopy.PerformLayout();
            this.tableLayoutDetail.ResumeLayout(false);
            this.tableLayoutDetail.PerformLayout();
            this.tableLayoutHeader.ResumeLayout(false);
            this.tableLayoutHeader.PerformLayout();
            this.tabPageActionPads.ResumeLayout(false);
            this.tableLayoutPanelActionPads.ResumeLayout(false);
            this.groupBoxSecondaryActionPads.ResumeLayout(false);
            this.groupBoxSecondaryActionPads.PerformLayout();
            this.groupBoxMainActionPads.ResumeLayout(false);
            this.groupBoxMainActionPads.PerformLayout();
            this.tabPageFeatures.ResumeLayout(false);
            this.tableLayoutPanel.ResumeLayout(false);
            this.groupBoxRefund.ResumeLayout(false);
            this.groupBoxRefund.PerformLayout();
            this.groupBoxOwner.ResumeLayout(false);
            this.groupBoxOwner.PerformLayout();
            this.mandatoryPanel.ResumeLayout(false);
            this.groupBoxFavorites.ResumeLayout(false);
            this.groupBoxFavorites.PerformLayout();
            this.groupBoxValidityStartDate.ResumeLayout(false);
            this.groupBoxValidityStartDate.PerformLayout();
            this.groupBoxQuantity.ResumeLayout(false);
            this.groupBoxQuantity.PerformLayout();
            this.groupBoxTicketIssuing.ResumeLayout(false);
            this.groupBoxTicketIssuing.PerformLayout();
            this.groupBoxShift.ResumeLayout(false);
            this.groupBoxShift.PerformLayout();
            this.groupBoxCancellation.ResumeLayout(false);
            this.groupBoxCancellation.PerformLayout();
            this.groupBoxRideHistory.ResumeLayout(false);
            this.groupBoxRideHistory.PerformLayout();
            this.tabControl.ResumeLayout(false);
            this.ResumeLayout(false);

        }
    }
}

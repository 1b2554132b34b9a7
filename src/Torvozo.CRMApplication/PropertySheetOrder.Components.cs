/*
 * Builds the order sheet's two tabs: the order details form, and a product tree beside a report
 * viewer and a button strip.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Torvozo.CRMApplication {
  /// <summary>
  ///   Property sheet for the CRM Orders
  /// </summary>
  internal partial class PropertySheetOrder : Torvozo.Application.PropertySheetControl {

    #region Private Methods

    /// <summary>
    /// Suspends layout on the containers before setting properties, then resumes it at the end so
    /// the children are arranged in one pass.
    /// </summary>
    private void InitializeComponent() {
      components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PropertySheetOrder));
      this.tabControl = new System.Windows.Forms.TabControl();
      this.tabPageFeatures = new System.Windows.Forms.TabPage();
      this.tableLayoutPanelFeatures = new System.Windows.Forms.TableLayoutPanel();
      this.groupBoxIdentification = new System.Windows.Forms.GroupBox();
      this.tableLayoutPanelIdentification = new System.Windows.Forms.TableLayoutPanel();
      this.panelIdentification1 = new System.Windows.Forms.Panel();
      this.textBoxVoucher = new System.Windows.Forms.TextBox();
      this.mandatoryPanelB2CCustomer = new TorvoZo.Windows.Forms.MandatoryPanel();
      this.oneToOneB2CCustomer = new TorvoZo.Windows.Forms.OneToOneRelation();
      this.textBoxOrderId = new System.Windows.Forms.TextBox();
      this.oneToOneRelationB2BCustomer = new TorvoZo.Windows.Forms.OneToOneRelation();
      this.massEditionLabelB2CCustomer = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.massEditionLabelOrderId = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.massEditionLabelVoucher = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.massEditionLabelB2BCustomer = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.panelIdentification2 = new System.Windows.Forms.Panel();
      this.oneToOneRelationSource = new TorvoZo.Windows.Forms.OneToOneRelation();
      this.dateTimePickerOrderDate = new System.Windows.Forms.DateTimePicker();
      this.textBoxRegistrationDate = new System.Windows.Forms.TextBox();
      this.textBoxExternalRef = new System.Windows.Forms.TextBox();
      this.massEditionLabelExternalRef = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.massEditionLabelRegistrationDate = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.massEditionLabelSource = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.massEditionLabelOrderDate = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.groupBoxOrderStatus = new System.Windows.Forms.GroupBox();
      this.tableLayoutPanelOrderStatus = new System.Windows.Forms.TableLayoutPanel();
      this.panelOrderStatus1 = new System.Windows.Forms.Panel();
      this.textBoxComment = new System.Windows.Forms.TextBox();
      this.textBoxStatus = new System.Windows.Forms.TextBox();
      this.massEditionLabelComment = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.massEditionLabelStatus = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.panelOrderStatus2 = new System.Windows.Forms.Panel();
      this.oneToOneRelationRejectionReason = new TorvoZo.Windows.Forms.OneToOneRelation();
      this.textBoxIssuingDate = new System.Windows.Forms.TextBox();
      this.massEditionLabelRejectionReason = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.massEditionLabelIssuingDate = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.groupBoxOrderDelivery = new System.Windows.Forms.GroupBox();
      this.tableLayoutPanelOrderDelivery = new System.Windows.Forms.TableLayoutPanel();
      this.panelDeliveryDate = new System.Windows.Forms.Panel();
      this.checkBoxDeliveryDateUnknown = new System.Windows.Forms.CheckBox();
      this.dateTimePickerDeliveryDate = new System.Windows.Forms.DateTimePicker();
      this.massEditionLabelDeliveryDate = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.panelAddress = new System.Windows.Forms.Panel();
      this.textBoxAddress2 = new System.Windows.Forms.TextBox();
      this.textBoxAddress3 = new System.Windows.Forms.TextBox();
      this.textBoxAddress1 = new System.Windows.Forms.TextBox();
      this.massEditionLabelAddress = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.panelHomeDelivery = new System.Windows.Forms.Panel();
      this.LabelLocation = new System.Windows.Forms.Label();
      this.oneToOneRelationDeliveryMode = new TorvoZo.Windows.Forms.OneToOneRelation();
      this.massEditionLabelDeliveryMode = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.oneToOneRelationLocation = new TorvoZo.Windows.Forms.OneToOneRelation();
      this.panelTown = new System.Windows.Forms.Panel();
      this.textBoxAddress4 = new System.Windows.Forms.TextBox();
      this.oneToOneRelationCountry = new TorvoZo.Windows.Forms.OneToOneRelation();
      this.textBoxTown = new System.Windows.Forms.TextBox();
      this.textBoxZipCode = new System.Windows.Forms.TextBox();
      this.massEditionLabelZipCode = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.massEditionLabelCountry = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.massEditionLabelTown = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.panelDeliveryContact = new System.Windows.Forms.Panel();
      this.oneToOneRelationDeliveryContact = new TorvoZo.Windows.Forms.OneToOneRelation();
      this.massEditionLabelDeliveryContact = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.tabPageOperations = new System.Windows.Forms.TabPage();
      this.panelProductList = new System.Windows.Forms.Panel();
      this.panelGrid = new System.Windows.Forms.Panel();
      this.panelGridFooter = new System.Windows.Forms.Panel();
      this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
      this.labelAmountTaxFree = new System.Windows.Forms.Label();
      this.labelTaxAmount = new System.Windows.Forms.Label();
      this.labelTaxAmountValue = new System.Windows.Forms.Label();
      this.labelAmountTaxFreeValue = new System.Windows.Forms.Label();
      this.labelAmountWithTaxValue = new System.Windows.Forms.Label();
      this.labelAmountWithTax = new System.Windows.Forms.Label();
      this.treeViewItems = new System.Windows.Forms.TreeView();
      this.treeViewItemImageList = new System.Windows.Forms.ImageList(this.components);
      this.splitterGrid = new TorvoZo.Windows.Forms.Splitter();
      this.panelBrowser = new System.Windows.Forms.Panel();
      this.panelBrowserBorders = new System.Windows.Forms.Panel();
      this.reportViewer = new TorvoZo.Windows.Forms.ReportViewerControl();
      this.panelGridButton = new System.Windows.Forms.Panel();
      this.toolStripProducts = new System.Windows.Forms.ToolStrip();
      this.buttonEditOperations = new System.Windows.Forms.ToolStripButton();
      this.buttonEditB2CCustomer = new System.Windows.Forms.ToolStripButton();
      this.toolStripConformitySeparator = new System.Windows.Forms.ToolStripSeparator();
      this.buttonSetConformity = new System.Windows.Forms.ToolStripButton();
      this.buttonSetConformityUnChecked = new System.Windows.Forms.ToolStripButton();
      this.buttonSetConformityChecked = new System.Windows.Forms.ToolStripButton();
      this.buttonSetConformityInvalid = new System.Windows.Forms.ToolStripSplitButton();
      this.buttonSetConformityBlocked = new System.Windows.Forms.ToolStripSplitButton();
      this.timerCheckingReport = new System.Windows.Forms.Timer(this.components);
      this.panelUserControl.SuspendLayout();
      this.tabControl.SuspendLayout();
      this.tabPageFeatures.SuspendLayout();
      this.tableLayoutPanelFeatures.SuspendLayout();
      this.groupBoxIdentification.SuspendLayout();
      this.tableLayoutPanelIdentification.SuspendLayout();
      this.panelIdentification1.SuspendLayout();
      this.mandatoryPanelB2CCustomer.SuspendLayout();
      this.panelIdentification2.SuspendLayout();
      this.groupBoxOrderStatus.SuspendLayout();
      this.tableLayoutPanelOrderStatus.SuspendLayout();
      this.panelOrderStatus1.SuspendLayout();
      this.panelOrderStatus2.SuspendLayout();
      this.groupBoxOrderDelivery.SuspendLayout();
      this.tableLayoutPanelOrderDelivery.SuspendLayout();
      this.panelDeliveryDate.SuspendLayout();
      this.panelAddress.SuspendLayout();
      this.panelHomeDelivery.SuspendLayout();
      this.panelTown.SuspendLayout();
      this.panelDeliveryContact.SuspendLayout();
      this.tabPageOperations.SuspendLayout();
      this.panelProductList.SuspendLayout();
      this.panelGrid.SuspendLayout();
      this.panelGridFooter.SuspendLayout();
      this.tableLayoutPanel1.SuspendLayout();
      this.panelBrowser.SuspendLayout();
      this.panelBrowserBorders.SuspendLayout();
      this.panelGridButton.SuspendLayout();
      this.toolStripProducts.SuspendLayout();
      this.SuspendLayout();
      // 
      // panelUserControl
      // 
      this.panelUserControl.Controls.Add(this.tabControl);
      this.panelUserControl.Size = new System.Drawing.Size(902, 571);
      // 
      // tabControl
      // 
      this.tabControl.Controls.Add(this.tabPageFeatures);
      this.tabControl.Controls.Add(this.tabPageOperations);
      this.tabControl.Dock = DockStyle.Fill;
      this.tabControl.Location = new System.Drawing.Point(0, 0);
      this.tabControl.Name = "tabControl";
      this.tabControl.Padding = new System.Drawing.Point(20, 8);
      this.tabControl.SelectedIndex = 0;
      this.tabControl.Size = new System.Drawing.Size(902, 571);
      this.tabControl.TabIndex = 0;
      this.tabControl.Selecting += new TabControlCancelEventHandler(tabControl_Selecting);
      // 
      // tabPageFeatures
      // 
      this.tabPageFeatures.BackColor = System.Drawing.SystemColors.Control;
      this.tabPageFeatures.Controls.Add(this.tableLayoutPanelFeatures);
      this.tabPageFeatures.Location = new System.Drawing.Point(4, 32);
      this.tabPageFeatures.Name = "tabPageFeatures";
      this.tabPageFeatures.Size = new System.Drawing.Size(894, 535);
      this.tabPageFeatures.TabIndex = 0;
      this.tabPageFeatures.Tag = "";
      this.tabPageFeatures.Text = "Features";
      // 
      // tableLayoutPanelFeatures
      // 
      this.tableLayoutPanelFeatures.ColumnCount = 1;
      this.tableLayoutPanelFeatures.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
      this.tableLayoutPanelFeatures.Controls.Add(this.groupBoxIdentification, 0, 0);
      this.tableLayoutPanelFeatures.Controls.Add(this.groupBoxOrderStatus, 0, 1);
      this.tableLayoutPanelFeatures.Controls.Add(this.groupBoxOrderDelivery, 0, 2);
      this.tableLayoutPanelFeatures.Dock = DockStyle.Fill;
      this.tableLayoutPanelFeatures.Location = new System.Drawing.Point(0, 0);
      this.tableLayoutPanelFeatures.Margin = new System.Windows.Forms.Padding(0);
      this.tableLayoutPanelFeatures.Name = "tableLayoutPanelFeatures";
      this.tableLayoutPanelFeatures.RowCount = 4;
      this.tableLayoutPanelFeatures.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 139F));
      this.tableLayoutPanelFeatures.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 105F));
      this.tableLayoutPanelFeatures.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 200F));
      this.tableLayoutPanelFeatures.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
      this.tableLayoutPanelFeatures.Size = new System.Drawing.Size(894, 535);
      this.tableLayoutPanelFeatures.TabIndex = 0;
      // 
      // groupBoxIdentification
      // 
      this.groupBoxIdentification.Controls.Add(this.tableLayoutPanelIdentification);
      this.groupBoxIdentification.Dock = DockStyle.Fill;
      this.groupBoxIdentification.Location = new System.Drawing.Point(3, 3);
      this.groupBoxIdentification.Name = "groupBoxIdentification";
      this.groupBoxIdentification.Size = new System.Drawing.Size(888, 133);
      this.groupBoxIdentification.TabIndex = 0;
      this.groupBoxIdentification.TabStop = false;
      this.groupBoxIdentification.Text = "Identification";
      // 
      // tableLayoutPanelIdentification
      // 
      this.tableLayoutPanelIdentification.ColumnCount = 2;
      this.tableLayoutPanelIdentification.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
      this.tableLayoutPanelIdentification.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
      this.tableLayoutPanelIdentification.Controls.Add(this.panelIdentification1, 0, 0);
      this.tableLayoutPanelIdentification.Controls.Add(this.panelIdentification2, 1, 0);
      this.tableLayoutPanelIdentification.Dock = DockStyle.Fill;
      this.tableLayoutPanelIdentification.Location = new System.Drawing.Point(3, 17);
      this.tableLayoutPanelIdentification.Name = "tableLayoutPanelIdentification";
      this.tableLayoutPanelIdentification.RowCount = 1;
      this.tableLayoutPanelIdentification.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
      this.tableLayoutPanelIdentification.Size = new System.Drawing.Size(882, 113);
      this.tableLayoutPanelIdentification.TabIndex = 3;
      // 
      // panelIdentification1
      // 
      this.panelIdentification1.Controls.Add(this.textBoxVoucher);
      this.panelIdentification1.Controls.Add(this.mandatoryPanelB2CCustomer);
      this.panelIdentification1.Controls.Add(this.textBoxOrderId);
      this.panelIdentification1.Controls.Add(this.oneToOneRelationB2BCustomer);
      this.panelIdentification1.Controls.Add(this.massEditionLabelB2CCustomer);
      this.panelIdentification1.Controls.Add(this.massEditionLabelOrderId);
      this.panelIdentification1.Controls.Add(this.massEditionLabelVoucher);
      this.panelIdentification1.Controls.Add(this.massEditionLabelB2BCustomer);
      this.panelIdentification1.Dock = DockStyle.Fill;
      this.panelIdentification1.Location = new System.Drawing.Point(0, 0);
      this.panelIdentification1.Margin = new System.Windows.Forms.Padding(0);
      this.panelIdentification1.Name = "panelIdentification1";
      this.panelIdentification1.Size = new System.Drawing.Size(441, 113);
      this.panelIdentification1.TabIndex = 0;
      this.panelIdentification1.Layout += new System.Windows.Forms.LayoutEventHandler(this.panelIdentification1_Layout);
      this.panelIdentification1.Resize += new System.EventHandler(this.panelIdentification1_Resize);
      // 
      // textBoxVoucher
      // 
      this.textBoxVoucher.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
      this.textBoxVoucher.Enabled = false;
      this.textBoxVoucher.Location = new System.Drawing.Point(127, 87);
      this.textBoxVoucher.Name = "textBoxVoucher";
      this.textBoxVoucher.Size = new System.Drawing.Size(304, 21);
      this.textBoxVoucher.TabIndex = 7;
      this.textBoxVoucher.TextChanged += new System.EventHandler(this.textBoxVoucher_TextChanged);
      // 
      // mandatoryPanelB2CCustomer
      // 
      this.mandatoryPanelB2CCustomer.AutoSize = true;
      this.mandatoryPanelB2CCustomer.AutoSizeMode = AutoSizeMode.GrowAndShrink;
      this.mandatoryPanelB2CCustomer.Controls.Add(this.oneToOneB2CCustomer);
      this.mandatoryPanelB2CCustomer.Location = new System.Drawing.Point(127, 31);
      this.mandatoryPanelB2CCustomer.Name = "mandatoryPanelB2CCustomer";
      this.mandatoryPanelB2CCustomer.Padding = new System.Windows.Forms.Padding(2);
      this.mandatoryPanelB2CCustomer.Size = new System.Drawing.Size(304, 25);
      this.mandatoryPanelB2CCustomer.TabIndex = 1;
      // 
      // oneToOneB2CCustomer
      // 
      this.oneToOneB2CCustomer.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneB2CCustomer.ButtonBrowseImage")));
      this.oneToOneB2CCustomer.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneB2CCustomer.ButtonEditImage")));
      this.oneToOneB2CCustomer.ButtonEditVisible = false;
      this.oneToOneB2CCustomer.Font = new System.Drawing.Font("Tahoma", 8.25F);
      this.oneToOneB2CCustomer.Location = new System.Drawing.Point(2, 2);
      this.oneToOneB2CCustomer.Margin = new System.Windows.Forms.Padding(0);
      this.oneToOneB2CCustomer.Name = "oneToOneB2CCustomer";
      this.oneToOneB2CCustomer.SelectedObject = null;
      this.oneToOneB2CCustomer.Size = new System.Drawing.Size(300, 21);
      this.oneToOneB2CCustomer.TabIndex = 0;
      this.oneToOneB2CCustomer.BrowseButtonClicked += new System.EventHandler(this.oneToOneB2CCustomer_BrowseButtonClicked);
      this.oneToOneB2CCustomer.EditButtonClicked += new System.EventHandler(this.oneToOneB2CCustomer_EditButtonClicked);
      this.oneToOneB2CCustomer.SelectedObjectChanged += new System.EventHandler(this.oneToOneB2CCustomer_SelectedObjectChanged);
      // 
      // textBoxOrderId
      // 
      this.textBoxOrderId.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
      this.textBoxOrderId.Enabled = false;
      this.textBoxOrderId.Location = new System.Drawing.Point(127, 6);
      this.textBoxOrderId.Name = "textBoxOrderId";
      this.textBoxOrderId.Size = new System.Drawing.Size(304, 21);
      this.textBoxOrderId.TabIndex = 1;
      // 
      // oneToOneRelationB2BCustomer
      // 
      this.oneToOneRelationB2BCustomer.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
      this.oneToOneRelationB2BCustomer.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationB2BCustomer.ButtonBrowseImage")));
      this.oneToOneRelationB2BCustomer.ButtonBrowseVisible = false;
      this.oneToOneRelationB2BCustomer.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationB2BCustomer.ButtonEditImage")));
      this.oneToOneRelationB2BCustomer.ButtonEditVisible = false;
      this.oneToOneRelationB2BCustomer.Enabled = false;
      this.oneToOneRelationB2BCustomer.Font = new System.Drawing.Font("Tahoma", 8.25F);
      this.oneToOneRelationB2BCustomer.Location = new System.Drawing.Point(127, 60);
      this.oneToOneRelationB2BCustomer.Name = "oneToOneRelationB2BCustomer";
      this.oneToOneRelationB2BCustomer.SelectedObject = null;
      this.oneToOneRelationB2BCustomer.Size = new System.Drawing.Size(304, 21);
      this.oneToOneRelationB2BCustomer.TabIndex = 5;
      this.oneToOneRelationB2BCustomer.WithNullObject = false;
      this.oneToOneRelationB2BCustomer.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationB2BCustomer_SelectedObjectChanged);
      // 
      // massEditionLabelB2CCustomer
      // 
      this.massEditionLabelB2CCustomer.AutoSize = true;
      this.massEditionLabelB2CCustomer.Location = new System.Drawing.Point(3, 35);
      this.massEditionLabelB2CCustomer.Name = "massEditionLabelB2CCustomer";
      this.massEditionLabelB2CCustomer.Size = new System.Drawing.Size(79, 13);
      this.massEditionLabelB2CCustomer.TabIndex = 2;
      this.massEditionLabelB2CCustomer.Text = "B2C Customer:";
      this.massEditionLabelB2CCustomer.TextAlign = ContentAlignment.MiddleLeft;
      // 
      // massEditionLabelOrderId
      // 
      this.massEditionLabelOrderId.AutoSize = true;
      this.massEditionLabelOrderId.Enabled = false;
      this.massEditionLabelOrderId.Location = new System.Drawing.Point(3, 9);
      this.massEditionLabelOrderId.Name = "massEditionLabelOrderId";
      this.massEditionLabelOrderId.Size = new System.Drawing.Size(47, 13);
      this.massEditionLabelOrderId.TabIndex = 0;
      this.massEditionLabelOrderId.Text = "Order#:";
      this.massEditionLabelOrderId.TextAlign = ContentAlignment.MiddleLeft;
      // 
      // massEditionLabelVoucher
      // 
      this.massEditionLabelVoucher.AutoSize = true;
      this.massEditionLabelVoucher.Enabled = false;
      this.massEditionLabelVoucher.Location = new System.Drawing.Point(3, 90);
      this.massEditionLabelVoucher.Name = "massEditionLabelVoucher";
      this.massEditionLabelVoucher.Size = new System.Drawing.Size(50, 13);
      this.massEditionLabelVoucher.TabIndex = 6;
      this.massEditionLabelVoucher.Text = "Voucher:";
      this.massEditionLabelVoucher.TextAlign = ContentAlignment.MiddleLeft;
      // 
      // massEditionLabelB2BCustomer
      // 
      this.massEditionLabelB2BCustomer.AutoSize = true;
      this.massEditionLabelB2BCustomer.Enabled = false;
      this.massEditionLabelB2BCustomer.Location = new System.Drawing.Point(3, 63);
      this.massEditionLabelB2BCustomer.Name = "massEditionLabelB2BCustomer";
      this.massEditionLabelB2BCustomer.Size = new System.Drawing.Size(78, 13);
      this.massEditionLabelB2BCustomer.TabIndex = 4;
      this.massEditionLabelB2BCustomer.Text = "B2B Customer:";
      this.massEditionLabelB2BCustomer.TextAlign = ContentAlignment.MiddleLeft;
      // 
      // panelIdentification2
      // 
      this.panelIdentification2.Controls.Add(this.oneToOneRelationSource);
      this.panelIdentification2.Controls.Add(this.dateTimePickerOrderDate);
      this.panelIdentification2.Controls.Add(this.textBoxRegistrationDate);
      this.panelIdentification2.Controls.Add(this.textBoxExternalRef);
      this.panelIdentification2.Controls.Add(this.massEditionLabelExternalRef);
      this.panelIdentification2.Controls.Add(this.massEditionLabelRegistrationDate);
      this.panelIdentification2.Controls.Add(this.massEditionLabelSource);
      this.panelIdentification2.Controls.Add(this.massEditionLabelOrderDate);
      this.panelIdentification2.Dock = DockStyle.Fill;
      this.panelIdentification2.Location = new System.Drawing.Point(441, 0);
      this.panelIdentification2.Margin = new System.Windows.Forms.Padding(0);
      this.panelIdentification2.Name = "panelIdentification2";
      this.panelIdentification2.Size = new System.Drawing.Size(441, 113);
      this.panelIdentification2.TabIndex = 1;
      // 
      // oneToOneRelationSource
      // 
      this.oneToOneRelationSource.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
      this.oneToOneRelationSource.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationSource.ButtonBrowseImage")));
      this.oneToOneRelationSource.ButtonBrowseVisible = false;
      this.oneToOneRelationSource.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationSource.ButtonEditImage")));
      this.oneToOneRelationSource.ButtonEditVisible = false;
      this.oneToOneRelationSource.Font = new System.Drawing.Font("Tahoma", 8.25F);
      this.oneToOneRelationSource.Location = new System.Drawing.Point(133, 33);
      this.oneToOneRelationSource.Name = "oneToOneRelationSource";
      this.oneToOneRelationSource.SelectedObject = null;
      this.oneToOneRelationSource.Size = new System.Drawing.Size(303, 21);
      this.oneToOneRelationSource.TabIndex = 3;
      this.oneToOneRelationSource.WithNullObject = false;
      this.oneToOneRelationSource.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationSource_SelectedObjectChanged);
      // 
      // dateTimePickerOrderDate
      // 
      this.dateTimePickerOrderDate.Format = DateTimePickerFormat.Short;
      this.dateTimePickerOrderDate.Location = new System.Drawing.Point(133, 60);
      this.dateTimePickerOrderDate.Name = "dateTimePickerOrderDate";
      this.dateTimePickerOrderDate.Size = new System.Drawing.Size(90, 21);
      this.dateTimePickerOrderDate.TabIndex = 5;
      this.dateTimePickerOrderDate.ValueChanged += new System.EventHandler(this.dateTimePickerOrderDate_ValueChanged);
      // 
      // textBoxRegistrationDate
      // 
      this.textBoxRegistrationDate.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
      this.textBoxRegistrationDate.Enabled = false;
      this.textBoxRegistrationDate.Location = new System.Drawing.Point(133, 87);
      this.textBoxRegistrationDate.Name = "textBoxRegistrationDate";
      this.textBoxRegistrationDate.Size = new System.Drawing.Size(303, 21);
      this.textBoxRegistrationDate.TabIndex = 7;
      this.textBoxRegistrationDate.TextChanged += new System.EventHandler(this.textBoxRegistrationDate_TextChanged);
      // 
      // textBoxExternalRef
      // 
      this.textBoxExternalRef.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
      this.textBoxExternalRef.Location = new System.Drawing.Point(133, 6);
      this.textBoxExternalRef.Name = "textBoxExternalRef";
      this.textBoxExternalRef.Size = new System.Drawing.Size(303, 21);
      this.textBoxExternalRef.TabIndex = 1;
      this.textBoxExternalRef.TextChanged += new System.EventHandler(this.textBoxExternalReference_TextChanged);
      // 
      // massEditionLabelExternalRef
      // 
      this.massEditionLabelExternalRef.AutoSize = true;
      this.massEditionLabelExternalRef.Location = new System.Drawing.Point(9, 9);
      this.massEditionLabelExternalRef.Name = "massEditionLabelExternalRef";
      this.massEditionLabelExternalRef.Size = new System.Drawing.Size(104, 13);
      this.massEditionLabelExternalRef.TabIndex = 0;
      this.massEditionLabelExternalRef.Text = "External Reference:";
      this.massEditionLabelExternalRef.TextAlign = ContentAlignment.MiddleLeft;
      // 
      // massEditionLabelRegistrationDate
      // 
      this.massEditionLabelRegistrationDate.AutoSize = true;
      this.massEditionLabelRegistrationDate.Enabled = false;
      this.massEditionLabelRegistrationDate.Location = new System.Drawing.Point(9, 90);
      this.massEditionLabelRegistrationDate.Name = "massEditionLabelRegistrationDate";
      this.massEditionLabelRegistrationDate.Size = new System.Drawing.Size(95, 13);
      this.massEditionLabelRegistrationDate.TabIndex = 6;
      this.massEditionLabelRegistrationDate.Text = "Registration Date:";
      this.massEditionLabelRegistrationDate.TextAlign = ContentAlignment.MiddleLeft;
      // 
      // massEditionLabelSource
      // 
      this.massEditionLabelSource.AutoSize = true;
      this.massEditionLabelSource.Location = new System.Drawing.Point(9, 36);
      this.massEditionLabelSource.Name = "massEditionLabelSource";
      this.massEditionLabelSource.Size = new System.Drawing.Size(44, 13);
      this.massEditionLabelSource.TabIndex = 2;
      this.massEditionLabelSource.Text = "Source:";
      this.massEditionLabelSource.TextAlign = ContentAlignment.MiddleLeft;
      // 
      // massEditionLabelOrderDate
      // 
      this.massEditionLabelOrderDate.AutoSize = true;
      this.massEditionLabelOrderDate.Location = new System.Drawing.Point(9, 64);
      this.massEditionLabelOrderDate.Name = "massEditionLabelOrderDate";
      this.massEditionLabelOrderDate.Size = new System.Drawing.Size(65, 13);
      this.massEditionLabelOrderDate.TabIndex = 4;
      this.massEditionLabelOrderDate.Text = "Order Date:";
      this.massEditionLabelOrderDate.TextAlign = ContentAlignment.MiddleLeft;
      // 
      // groupBoxOrderStatus
      // 
      this.groupBoxOrderStatus.Controls.Add(this.tableLayoutPanelOrderStatus);
      this.groupBoxOrderStatus.Dock = DockStyle.Fill;
      this.groupBoxOrderStatus.Location = new System.Drawing.Point(3, 142);
      this.groupBoxOrderStatus.Name = "groupBoxOrderStatus";
      this.groupBoxOrderStatus.Size = new System.Drawing.Size(888, 99);
      this.groupBoxOrderStatus.TabIndex = 1;
      this.groupBoxOrderStatus.TabStop = false;
      this.groupBoxOrderStatus.Text = "Order Status";
      // 
      // tableLayoutPanelOrderStatus
      // 
      this.tableLayoutPanelOrderStatus.ColumnCount = 2;
      this.tableLayoutPanelOrderStatus.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
      this.tableLayoutPanelOrderStatus.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
      this.tableLayoutPanelOrderStatus.Controls.Add(this.panelOrderStatus1, 0, 0);
      this.tableLayoutPanelOrderStatus.Controls.Add(this.panelOrderStatus2, 1, 0);
      this.tableLayoutPanelOrderStatus.Dock = DockStyle.Fill;
      this.tableLayoutPanelOrderStatus.Location = new System.Drawing.Point(3, 17);
      this.tableLayoutPanelOrderStatus.Name = "tableLayoutPanelOrderStatus";
      this.tableLayoutPanelOrderStatus.RowCount = 1;
      this.tableLayoutPanelOrderStatus.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
      this.tableLayoutPanelOrderStatus.Size = new System.Drawing.Size(882, 79);
      this.tableLayoutPanelOrderStatus.TabIndex = 8;
      // 
      // panelOrderStatus1
      // 
      this.panelOrderStatus1.Controls.Add(this.textBoxComment);
      this.panelOrderStatus1.Controls.Add(this.textBoxStatus);
      this.panelOrderStatus1.Controls.Add(this.massEditionLabelComment);
      this.panelOrderStatus1.Controls.Add(this.massEditionLabelStatus);
      this.panelOrderStatus1.Dock = DockStyle.Fill;
      this.panelOrderStatus1.Location = new System.Drawing.Point(0, 0);
      this.panelOrderStatus1.Margin = new System.Windows.Forms.Padding(0);
      this.panelOrderStatus1.Name = "panelOrderStatus1";
      this.panelOrderStatus1.Size = new System.Drawing.Size(441, 79);
      this.panelOrderStatus1.TabIndex = 0;
      // 
      // textBoxComment
      // 
      this.textBoxComment.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
      this.textBoxComment.Location = new System.Drawing.Point(127, global::Torvozo.CRMApplication.PropertySheetOrder._cMaxSelectedItemsInOneToOne);
      this.textBoxComment.Multiline = true;
      this.textBoxComment.Name = "textBoxComment";
      this.textBoxComment.ScrollBars = ScrollBars.Vertical;
      this.textBoxComment.Size = new System.Drawing.Size(304, 46);
      this.textBoxComment.TabIndex = 3;
      this.textBoxComment.TextChanged += new System.EventHandler(this.textBoxComment_TextChanged);
      // 
      // textBoxStatus
      // 
      this.textBoxStatus.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
      this.textBoxStatus.Enabled = false;
      this.textBoxStatus.Location = new System.Drawing.Point(127, 3);
      this.textBoxStatus.Name = "textBoxStatus";
      this.textBoxStatus.Size = new System.Drawing.Size(304, 21);
      this.textBoxStatus.TabIndex = 1;
      this.textBoxStatus.TextChanged += new System.EventHandler(this.textBoxStatus_TextChanged);
      // 
      // massEditionLabelComment
      // 
      this.massEditionLabelComment.AutoSize = true;
      this.massEditionLabelComment.Location = new System.Drawing.Point(3, 31);
      this.massEditionLabelComment.Name = "massEditionLabelComment";
      this.massEditionLabelComment.Size = new System.Drawing.Size(56, 13);
      this.massEditionLabelComment.TabIndex = 2;
      this.massEditionLabelComment.Text = "Comment:";
      this.massEditionLabelComment.TextAlign = ContentAlignment.MiddleLeft;
      // 
      // massEditionLabelStatus
      // 
      this.massEditionLabelStatus.AutoSize = true;
      this.massEditionLabelStatus.Enabled = false;
      this.massEditionLabelStatus.Location = new System.Drawing.Point(3, 7);
      this.massEditionLabelStatus.Name = "massEditionLabelStatus";
      this.massEditionLabelStatus.Size = new System.Drawing.Size(42, 13);
      this.massEditionLabelStatus.TabIndex = 0;
      this.massEditionLabelStatus.Text = "Status:";
      this.massEditionLabelStatus.TextAlign = ContentAlignment.MiddleLeft;
      // 
      // panelOrderStatus2
      // 
      this.panelOrderStatus2.Controls.Add(this.oneToOneRelationRejectionReason);
      this.panelOrderStatus2.Controls.Add(this.textBoxIssuingDate);
      this.panelOrderStatus2.Controls.Add(this.massEditionLabelRejectionReason);
      this.panelOrderStatus2.Controls.Add(this.massEditionLabelIssuingDate);
      this.panelOrderStatus2.Dock = DockStyle.Fill;
      this.panelOrderStatus2.Location = new System.Drawing.Point(441, 0);
      this.panelOrderStatus2.Margin = new System.Windows.Forms.Padding(0);
      this.panelOrderStatus2.Name = "panelOrderStatus2";
      this.panelOrderStatus2.Size = new System.Drawing.Size(441, 79);
      this.panelOrderStatus2.TabIndex = 1;
      // 
      // oneToOneRelationRejectionReason
      // 
      this.oneToOneRelationRejectionReason.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
      this.oneToOneRelationRejectionReason.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationRejectionReason.ButtonBrowseImage")));
      this.oneToOneRelationRejectionReason.ButtonBrowseVisible = false;
      this.oneToOneRelationRejectionReason.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationRejectionReason.ButtonEditImage")));
      this.oneToOneRelationRejectionReason.ButtonEditVisible = false;
      this.oneToOneRelationRejectionReason.Font = new System.Drawing.Font("Tahoma", 8.25F);
      this.oneToOneRelationRejectionReason.Location = new System.Drawing.Point(133, 3);
      this.oneToOneRelationRejectionReason.Name = "oneToOneRelationRejectionReason";
      this.oneToOneRelationRejectionReason.SelectedObject = null;
      this.oneToOneRelationRejectionReason.Size = new System.Drawing.Size(303, 21);
      this.oneToOneRelationRejectionReason.TabIndex = 3;
      this.oneToOneRelationRejectionReason.WithNullObject = false;
      this.oneToOneRelationRejectionReason.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationRejectionReason_SelectedObjectChanged);
      // 
      // textBoxIssuingDate
      // 
      this.textBoxIssuingDate.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
      this.textBoxIssuingDate.Enabled = false;
      this.textBoxIssuingDate.Location = new System.Drawing.Point(133, 55);
      this.textBoxIssuingDate.Name = "textBoxIssuingDate";
      this.textBoxIssuingDate.Size = new System.Drawing.Size(303, 21);
      this.textBoxIssuingDate.TabIndex = 5;
      this.textBoxIssuingDate.TextChanged += new System.EventHandler(this.textBoxIssuingDate_TextChanged);
      // 
      // massEditionLabelRejectionReason
      // 
      this.massEditionLabelRejectionReason.AutoSize = true;
      this.massEditionLabelRejectionReason.Location = new System.Drawing.Point(9, 7);
      this.massEditionLabelRejectionReason.Name = "massEditionLabelRejectionReason";
      this.massEditionLabelRejectionReason.Size = new System.Drawing.Size(95, 13);
      this.massEditionLabelRejectionReason.TabIndex = 2;
      this.massEditionLabelRejectionReason.Text = "Rejection Reason:";
      this.massEditionLabelRejectionReason.TextAlign = ContentAlignment.MiddleLeft;
      // 
      // massEditionLabelIssuingDate
      // 
      this.massEditionLabelIssuingDate.AutoSize = true;
      this.massEditionLabelIssuingDate.Enabled = false;
      this.massEditionLabelIssuingDate.Location = new System.Drawing.Point(9, 58);
      this.massEditionLabelIssuingDate.Name = "massEditionLabelIssuingDate";
      this.massEditionLabelIssuingDate.Size = new System.Drawing.Size(71, 13);
      this.massEditionLabelIssuingDate.TabIndex = 4;
      this.massEditionLabelIssuingDate.Text = "Issuing Date:";
      this.massEditionLabelIssuingDate.TextAlign = ContentAlignment.MiddleLeft;
      // 
      // groupBoxOrderDelivery
      // 
      this.tableLayoutPanelFeatures.SetColumnSpan(this.groupBoxOrderDelivery, 2);
      this.groupBoxOrderDelivery.Controls.Add(this.tableLayoutPanelOrderDelivery);
      this.groupBoxOrderDelivery.Dock = DockStyle.Fill;
      this.groupBoxOrderDelivery.Location = new System.Drawing.Point(3, 247);
      this.groupBoxOrderDelivery.Name = "groupBoxOrderDelivery";
      this.groupBoxOrderDelivery.Size = new System.Drawing.Size(888, 194);
      this.groupBoxOrderDelivery.TabIndex = 2;
      this.groupBoxOrderDelivery.TabStop = false;
      this.groupBoxOrderDelivery.Text = "Order Delivery";
      // 
      // tableLayoutPanelOrderDelivery
      // 
      this.tableLayoutPanelOrderDelivery.ColumnCount = 2;
      this.tableLayoutPanelOrderDelivery.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
      this.tableLayoutPanelOrderDelivery.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
      this.tableLayoutPanelOrderDelivery.Controls.Add(this.panelDeliveryDate, 1, 0);
      this.tableLayoutPanelOrderDelivery.Controls.Add(this.panelAddress, 0, 2);
      this.tableLayoutPanelOrderDelivery.Controls.Add(this.panelHomeDelivery, 0, 0);
      this.tableLayoutPanelOrderDelivery.Controls.Add(this.panelTown, 1, 2);
      this.tableLayoutPanelOrderDelivery.Controls.Add(this.panelDeliveryContact, 0, 1);
      this.tableLayoutPanelOrderDelivery.Dock = DockStyle.Fill;
      this.tableLayoutPanelOrderDelivery.Location = new System.Drawing.Point(3, 17);
      this.tableLayoutPanelOrderDelivery.Margin = new System.Windows.Forms.Padding(0);
      this.tableLayoutPanelOrderDelivery.Name = "tableLayoutPanelOrderDelivery";
      this.tableLayoutPanelOrderDelivery.RowCount = 3;
      this.tableLayoutPanelOrderDelivery.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 65F));
      this.tableLayoutPanelOrderDelivery.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28F));
      this.tableLayoutPanelOrderDelivery.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
      this.tableLayoutPanelOrderDelivery.Size = new System.Drawing.Size(882, 174);
      this.tableLayoutPanelOrderDelivery.TabIndex = 10;
      // 
      // panelDeliveryDate
      // 
      this.panelDeliveryDate.Controls.Add(this.checkBoxDeliveryDateUnknown);
      this.panelDeliveryDate.Controls.Add(this.dateTimePickerDeliveryDate);
      this.panelDeliveryDate.Controls.Add(this.massEditionLabelDeliveryDate);
      this.panelDeliveryDate.Dock = DockStyle.Fill;
      this.panelDeliveryDate.Location = new System.Drawing.Point(441, 0);
      this.panelDeliveryDate.Margin = new System.Windows.Forms.Padding(0);
      this.panelDeliveryDate.Name = "panelDeliveryDate";
      this.panelDeliveryDate.Size = new System.Drawing.Size(441, 65);
      this.panelDeliveryDate.TabIndex = 1;
      // 
      // checkBoxDeliveryDateUnknown
      // 
      this.checkBoxDeliveryDateUnknown.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
      this.checkBoxDeliveryDateUnknown.AutoSize = true;
      this.checkBoxDeliveryDateUnknown.Checked = true;
      this.checkBoxDeliveryDateUnknown.CheckState = CheckState.Checked;
      this.checkBoxDeliveryDateUnknown.Location = new System.Drawing.Point(133, 2);
      this.checkBoxDeliveryDateUnknown.Name = "checkBoxDeliveryDateUnknown";
      this.checkBoxDeliveryDateUnknown.Size = new System.Drawing.Size(70, 17);
      this.checkBoxDeliveryDateUnknown.TabIndex = 1;
      this.checkBoxDeliveryDateUnknown.Text = "Unknown";
      this.checkBoxDeliveryDateUnknown.UseVisualStyleBackColor = true;
      this.checkBoxDeliveryDateUnknown.CheckedChanged += new System.EventHandler(this.checkBoxDeliveryDateUnknown_CheckedChanged);
      this.checkBoxDeliveryDateUnknown.EnabledChanged += new System.EventHandler(this.checkBoxDeliveryDateUnknown_EnabledChanged);
      // 
      // dateTimePickerDeliveryDate
      // 
      this.dateTimePickerDeliveryDate.Enabled = false;
      this.dateTimePickerDeliveryDate.Format = DateTimePickerFormat.Short;
      this.dateTimePickerDeliveryDate.Location = new System.Drawing.Point(133, 25);
      this.dateTimePickerDeliveryDate.Name = "dateTimePickerDeliveryDate";
      this.dateTimePickerDeliveryDate.Size = new System.Drawing.Size(90, 21);
      this.dateTimePickerDeliveryDate.TabIndex = 2;
      this.dateTimePickerDeliveryDate.ValueChanged += new System.EventHandler(this.dateTimePickerDeliveryDate_ValueChanged);
      // 
      // massEditionLabelDeliveryDate
      // 
      this.massEditionLabelDeliveryDate.AutoSize = true;
      this.massEditionLabelDeliveryDate.Location = new System.Drawing.Point(9, 3);
      this.massEditionLabelDeliveryDate.Name = "massEditionLabelDeliveryDate";
      this.massEditionLabelDeliveryDate.Size = new System.Drawing.Size(76, 13);
      this.massEditionLabelDeliveryDate.TabIndex = 0;
      this.massEditionLabelDeliveryDate.Text = "Delivery Date:";
      this.massEditionLabelDeliveryDate.TextAlign = ContentAlignment.MiddleLeft;
      // 
      // panelAddress
      // 
      this.panelAddress.Controls.Add(this.textBoxAddress2);
      this.panelAddress.Controls.Add(this.textBoxAddress3);
      this.panelAddress.Controls.Add(this.textBoxAddress1);
      this.panelAddress.Controls.Add(this.massEditionLabelAddress);
      this.panelAddress.Dock = DockStyle.Fill;
      this.panelAddress.Location = new System.Drawing.Point(0, 93);
      this.panelAddress.Margin = new System.Windows.Forms.Padding(0);
      this.panelAddress.Name = "panelAddress";
      this.panelAddress.Size = new System.Drawing.Size(441, 81);
      this.panelAddress.TabIndex = 2;
      // 
      // textBoxAddress2
      // 
      this.textBoxAddress2.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
      this.textBoxAddress2.Location = new System.Drawing.Point(127, 27);
      this.textBoxAddress2.Name = "textBoxAddress2";
      this.textBoxAddress2.Size = new System.Drawing.Size(304, 21);
      this.textBoxAddress2.TabIndex = 2;
      this.textBoxAddress2.TextChanged += new System.EventHandler(this.textBoxAddress2_TextChanged);
      // 
      // textBoxAddress3
      // 
      this.textBoxAddress3.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
      this.textBoxAddress3.Location = new System.Drawing.Point(127, 54);
      this.textBoxAddress3.Name = "textBoxAddress3";
      this.textBoxAddress3.Size = new System.Drawing.Size(304, 21);
      this.textBoxAddress3.TabIndex = 3;
      this.textBoxAddress3.TextChanged += new System.EventHandler(this.textBoxAddress3_TextChanged);
      // 
      // textBoxAddress1
      // 
      this.textBoxAddress1.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
      this.textBoxAddress1.Location = new System.Drawing.Point(127, 0);
      this.textBoxAddress1.Name = "textBoxAddress1";
      this.textBoxAddress1.Size = new System.Drawing.Size(304, 21);
      this.textBoxAddress1.TabIndex = 1;
      this.textBoxAddress1.TextChanged += new System.EventHandler(this.textBoxAddress1_TextChanged);
      // 
      // massEditionLabelAddress
      // 
      this.massEditionLabelAddress.AutoSize = true;
      this.massEditionLabelAddress.Location = new System.Drawing.Point(3, 4);
      this.massEditionLabelAddress.Name = "massEditionLabelAddress";
      this.massEditionLabelAddress.Size = new System.Drawing.Size(50, 13);
      this.massEditionLabelAddress.TabIndex = 0;
      this.massEditionLabelAddress.Text = "Address:";
      this.massEditionLabelAddress.TextAlign = ContentAlignment.MiddleLeft;
      // 
      // panelHomeDelivery
      // 
      this.panelHomeDelivery.Controls.Add(this.LabelLocation);
      this.panelHomeDelivery.Controls.Add(this.oneToOneRelationDeliveryMode);
      this.panelHomeDelivery.Controls.Add(this.massEditionLabelDeliveryMode);
      this.panelHomeDelivery.Controls.Add(this.oneToOneRelationLocation);
      this.panelHomeDelivery.Dock = DockStyle.Fill;
      this.panelHomeDelivery.Location = new System.Drawing.Point(0, 0);
      this.panelHomeDelivery.Margin = new System.Windows.Forms.Padding(0);
      this.panelHomeDelivery.Name = "panelHomeDelivery";
      this.panelHomeDelivery.Size = new System.Drawing.Size(441, 65);
      this.panelHomeDelivery.TabIndex = 0;
      // 
      // LabelLocation
      // 
      this.LabelLocation.AutoSize = true;
      this.LabelLocation.Location = new System.Drawing.Point(3, 29);
      this.LabelLocation.Name = "LabelLocation";
      this.LabelLocation.Size = new System.Drawing.Size(51, 13);
      this.LabelLocation.TabIndex = 2;
      this.LabelLocation.Text = "Location:";
      // 
      // oneToOneRelationDeliveryMode
      // 
      this.oneToOneRelationDeliveryMode.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
      this.oneToOneRelationDeliveryMode.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationDeliveryMode.ButtonBrowseImage")));
      this.oneToOneRelationDeliveryMode.ButtonBrowseVisible = false;
      this.oneToOneRelationDeliveryMode.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationDeliveryMode.ButtonEditImage")));
      this.oneToOneRelationDeliveryMode.ButtonEditVisible = false;
      this.oneToOneRelationDeliveryMode.Enabled = false;
      this.oneToOneRelationDeliveryMode.Font = new System.Drawing.Font("Tahoma", 8.25F);
      this.oneToOneRelationDeliveryMode.Location = new System.Drawing.Point(127, 0);
      this.oneToOneRelationDeliveryMode.Name = "oneToOneRelationDeliveryMode";
      this.oneToOneRelationDeliveryMode.SelectedObject = null;
      this.oneToOneRelationDeliveryMode.Size = new System.Drawing.Size(304, 21);
      this.oneToOneRelationDeliveryMode.TabIndex = 1;
      this.oneToOneRelationDeliveryMode.WithNullObject = false;
      this.oneToOneRelationDeliveryMode.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationDeliveryMode_SelectedObjectChanged);
      this.oneToOneRelationDeliveryMode.EnabledChanged += new System.EventHandler(this.oneToOneRelationDeliveryMode_EnabledChanged);
      // 
      // massEditionLabelDeliveryMode
      // 
      this.massEditionLabelDeliveryMode.AutoSize = true;
      this.massEditionLabelDeliveryMode.Location = new System.Drawing.Point(3, 4);
      this.massEditionLabelDeliveryMode.Name = "massEditionLabelDeliveryMode";
      this.massEditionLabelDeliveryMode.Size = new System.Drawing.Size(76, 13);
      this.massEditionLabelDeliveryMode.TabIndex = 0;
      this.massEditionLabelDeliveryMode.Text = "DeliveryMode:";
      this.massEditionLabelDeliveryMode.TextAlign = ContentAlignment.MiddleLeft;
      // 
      // oneToOneRelationLocation
      // 
      this.oneToOneRelationLocation.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
      this.oneToOneRelationLocation.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationLocation.ButtonBrowseImage")));
      this.oneToOneRelationLocation.ButtonBrowseVisible = false;
      this.oneToOneRelationLocation.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationLocation.ButtonEditImage")));
      this.oneToOneRelationLocation.ButtonEditVisible = false;
      this.oneToOneRelationLocation.Enabled = false;
      this.oneToOneRelationLocation.Font = new System.Drawing.Font("Tahoma", 8.25F);
      this.oneToOneRelationLocation.Location = new System.Drawing.Point(127, 27);
      this.oneToOneRelationLocation.Name = "oneToOneRelationLocation";
      this.oneToOneRelationLocation.SelectedObject = null;
      this.oneToOneRelationLocation.Size = new System.Drawing.Size(304, 21);
      this.oneToOneRelationLocation.TabIndex = 3;
      this.oneToOneRelationLocation.WithNullObject = false;
      this.oneToOneRelationLocation.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationLocation_SelectedObjectChanged);
      // 
      // panelTown
      // 
      this.panelTown.Controls.Add(this.textBoxAddress4);
      this.panelTown.Controls.Add(this.oneToOneRelationCountry);
      this.panelTown.Controls.Add(this.textBoxTown);
      this.panelTown.Controls.Add(this.textBoxZipCode);
      this.panelTown.Controls.Add(this.massEditionLabelZipCode);
      this.panelTown.Controls.Add(this.massEditionLabelCountry);
      this.panelTown.Controls.Add(this.massEditionLabelTown);
      this.panelTown.Dock = DockStyle.Fill;
      this.panelTown.Location = new System.Drawing.Point(441, 93);
      this.panelTown.Margin = new System.Windows.Forms.Padding(0);
      this.panelTown.Name = "panelTown";
      this.panelTown.Size = new System.Drawing.Size(441, 81);
      this.panelTown.TabIndex = 3;
      // 
      // textBoxAddress4
      // 
      this.textBoxAddress4.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
      this.textBoxAddress4.Location = new System.Drawing.Point(133, 0);
      this.textBoxAddress4.Name = "textBoxAddress4";
      this.textBoxAddress4.Size = new System.Drawing.Size(303, 21);
      this.textBoxAddress4.TabIndex = 0;
      this.textBoxAddress4.TextChanged += new System.EventHandler(this.textBoxAddress4_TextChanged);
      // 
      // oneToOneRelationCountry
      // 
      this.oneToOneRelationCountry.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
      this.oneToOneRelationCountry.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationCountry.ButtonBrowseImage")));
      this.oneToOneRelationCountry.ButtonBrowseVisible = false;
      this.oneToOneRelationCountry.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationCountry.ButtonEditImage")));
      this.oneToOneRelationCountry.ButtonEditVisible = false;
      this.oneToOneRelationCountry.Font = new System.Drawing.Font("Tahoma", 8.25F);
      this.oneToOneRelationCountry.Location = new System.Drawing.Point(133, 54);
      this.oneToOneRelationCountry.Name = "oneToOneRelationCountry";
      this.oneToOneRelationCountry.SelectedObject = null;
      this.oneToOneRelationCountry.Size = new System.Drawing.Size(303, 21);
      this.oneToOneRelationCountry.TabIndex = 6;
      this.oneToOneRelationCountry.WithNullObject = false;
      this.oneToOneRelationCountry.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationCountry_SelectedObjectChanged);
      // 
      // textBoxTown
      // 
      this.textBoxTown.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
      this.textBoxTown.Location = new System.Drawing.Point(275, 27);
      this.textBoxTown.Name = "textBoxTown";
      this.textBoxTown.Size = new System.Drawing.Size(161, 21);
      this.textBoxTown.TabIndex = 4;
      this.textBoxTown.TextChanged += new System.EventHandler(this.textBoxTown_TextChanged);
      // 
      // textBoxZipCode
      // 
      this.textBoxZipCode.Location = new System.Drawing.Point(133, 27);
      this.textBoxZipCode.Name = "textBoxZipCode";
      this.textBoxZipCode.Size = new System.Drawing.Size(90, 21);
      this.textBoxZipCode.TabIndex = 2;
      this.textBoxZipCode.TextChanged += new System.EventHandler(this.textBoxZipCode_TextChanged);
      // 
      // massEditionLabelZipCode
      // 
      this.massEditionLabelZipCode.AutoSize = true;
      this.massEditionLabelZipCode.Location = new System.Drawing.Point(8, global::Torvozo.CRMApplication.PropertySheetOrder._cMaxSelectedItemsInOneToOne);
      this.massEditionLabelZipCode.Name = "massEditionLabelZipCode";
      this.massEditionLabelZipCode.Size = new System.Drawing.Size(51, 13);
      this.massEditionLabelZipCode.TabIndex = 1;
      this.massEditionLabelZipCode.Text = "Zip code:";
      this.massEditionLabelZipCode.TextAlign = ContentAlignment.MiddleLeft;
      // 
      // massEditionLabelCountry
      // 
      this.massEditionLabelCountry.AutoSize = true;
      this.massEditionLabelCountry.Location = new System.Drawing.Point(9, 58);
      this.massEditionLabelCountry.Name = "massEditionLabelCountry";
      this.massEditionLabelCountry.Size = new System.Drawing.Size(50, 13);
      this.massEditionLabelCountry.TabIndex = 5;
      this.massEditionLabelCountry.Text = "Country:";
      this.massEditionLabelCountry.TextAlign = ContentAlignment.MiddleLeft;
      // 
      // massEditionLabelTown
      // 
      this.massEditionLabelTown.AutoSize = true;
      this.massEditionLabelTown.Location = new System.Drawing.Point(229, global::Torvozo.CRMApplication.PropertySheetOrder._cMaxSelectedItemsInOneToOne);
      this.massEditionLabelTown.Name = "massEditionLabelTown";
      this.massEditionLabelTown.Size = new System.Drawing.Size(37, 13);
      this.massEditionLabelTown.TabIndex = 3;
      this.massEditionLabelTown.Text = "Town:";
      this.massEditionLabelTown.TextAlign = ContentAlignment.MiddleLeft;
      // 
      // panelDeliveryContact
      // 
      this.tableLayoutPanelOrderDelivery.SetColumnSpan(this.panelDeliveryContact, 2);
      this.panelDeliveryContact.Controls.Add(this.oneToOneRelationDeliveryContact);
      this.panelDeliveryContact.Controls.Add(this.massEditionLabelDeliveryContact);
      this.panelDeliveryContact.Dock = DockStyle.Fill;
      this.panelDeliveryContact.Location = new System.Drawing.Point(0, 65);
      this.panelDeliveryContact.Margin = new System.Windows.Forms.Padding(0);
      this.panelDeliveryContact.Name = "panelDeliveryContact";
      this.panelDeliveryContact.Size = new System.Drawing.Size(882, 28);
      this.panelDeliveryContact.TabIndex = 4;
      // 
      // oneToOneRelationDeliveryContact
      // 
      this.oneToOneRelationDeliveryContact.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
      this.oneToOneRelationDeliveryContact.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationDeliveryContact.ButtonBrowseImage")));
      this.oneToOneRelationDeliveryContact.ButtonBrowseVisible = false;
      this.oneToOneRelationDeliveryContact.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationDeliveryContact.ButtonEditImage")));
      this.oneToOneRelationDeliveryContact.ButtonEditVisible = false;
      this.oneToOneRelationDeliveryContact.Font = new System.Drawing.Font("Tahoma", 8.25F);
      this.oneToOneRelationDeliveryContact.Location = new System.Drawing.Point(127, 1);
      this.oneToOneRelationDeliveryContact.Margin = new System.Windows.Forms.Padding(0);
      this.oneToOneRelationDeliveryContact.Name = "oneToOneRelationDeliveryContact";
      this.oneToOneRelationDeliveryContact.SelectedObject = null;
      this.oneToOneRelationDeliveryContact.Size = new System.Drawing.Size(750, 21);
      this.oneToOneRelationDeliveryContact.TabIndex = 3;
      this.oneToOneRelationDeliveryContact.BrowseButtonClicked += new System.EventHandler(this.oneToOneRelationDeliveryContact_BrowseButtonClicked);
      this.oneToOneRelationDeliveryContact.EditButtonClicked += new System.EventHandler(this.oneToOneRelationDeliveryContact_EditButtonClicked);
      this.oneToOneRelationDeliveryContact.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationDeliveryContact_SelectedObjectChanged);
      // 
      // massEditionLabelDeliveryContact
      // 
      this.massEditionLabelDeliveryContact.AutoSize = true;
      this.massEditionLabelDeliveryContact.Location = new System.Drawing.Point(3, 4);
      this.massEditionLabelDeliveryContact.Name = "massEditionLabelDeliveryContact";
      this.massEditionLabelDeliveryContact.Size = new System.Drawing.Size(49, 13);
      this.massEditionLabelDeliveryContact.TabIndex = 3;
      this.massEditionLabelDeliveryContact.Text = "Contact:";
      this.massEditionLabelDeliveryContact.TextAlign = ContentAlignment.MiddleLeft;
      // 
      // tabPageOperations
      // 
      this.tabPageOperations.BackColor = System.Drawing.SystemColors.Control;
      this.tabPageOperations.Controls.Add(this.panelProductList);
      this.tabPageOperations.Controls.Add(this.panelGridButton);
      this.tabPageOperations.Location = new System.Drawing.Point(4, 32);
      this.tabPageOperations.Name = "tabPageOperations";
      this.tabPageOperations.Size = new System.Drawing.Size(894, 535);
      this.tabPageOperations.TabIndex = 2;
      this.tabPageOperations.Tag = "";
      this.tabPageOperations.Text = "Products List";
      // 
      // panelProductList
      // 
      this.panelProductList.Controls.Add(this.panelGrid);
      this.panelProductList.Controls.Add(this.splitterGrid);
      this.panelProductList.Controls.Add(this.panelBrowser);
      this.panelProductList.Dock = DockStyle.Fill;
      this.panelProductList.Location = new System.Drawing.Point(0, 0);
      this.panelProductList.Name = "panelProductList";
      this.panelProductList.Size = new System.Drawing.Size(836, 535);
      this.panelProductList.TabIndex = 13;
      this.panelProductList.SizeChanged += new System.EventHandler(this.panelProductList_SizeChanged);
      // 
      // panelGrid
      // 
      this.panelGrid.BackColor = System.Drawing.SystemColors.Window;
      this.panelGrid.BorderStyle = BorderStyle.Fixed3D;
      this.panelGrid.Controls.Add(this.panelGridFooter);
      this.panelGrid.Controls.Add(this.treeViewItems);
      this.panelGrid.Dock = DockStyle.Fill;
      this.panelGrid.Location = new System.Drawing.Point(0, 0);
      this.panelGrid.Name = "panelGrid";
      this.panelGrid.Size = new System.Drawing.Size(420, 535);
      this.panelGrid.TabIndex = 0;
      // 
      // panelGridFooter
      // 
      this.panelGridFooter.BackColor = System.Drawing.SystemColors.Info;
      this.panelGridFooter.Controls.Add(this.tableLayoutPanel1);
      this.panelGridFooter.Dock = DockStyle.Bottom;
      this.panelGridFooter.Location = new System.Drawing.Point(0, 458);
      this.panelGridFooter.Name = "panelGridFooter";
      this.panelGridFooter.Size = new System.Drawing.Size(416, 73);
      this.panelGridFooter.TabIndex = 8;
      // 
      // tableLayoutPanel1
      // 
      this.tableLayoutPanel1.BackColor = System.Drawing.SystemColors.Window;
      this.tableLayoutPanel1.ColumnCount = 2;
      this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
      this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100F));
      this.tableLayoutPanel1.Controls.Add(this.labelAmountTaxFree, 0, 0);
      this.tableLayoutPanel1.Controls.Add(this.labelTaxAmount, 0, 1);
      this.tableLayoutPanel1.Controls.Add(this.labelTaxAmountValue, 1, 1);
      this.tableLayoutPanel1.Controls.Add(this.labelAmountTaxFreeValue, 1, 0);
      this.tableLayoutPanel1.Controls.Add(this.labelAmountWithTaxValue, 1, 2);
      this.tableLayoutPanel1.Controls.Add(this.labelAmountWithTax, 0, 2);
      this.tableLayoutPanel1.Dock = DockStyle.Fill;
      this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
      this.tableLayoutPanel1.Name = "tableLayoutPanel1";
      this.tableLayoutPanel1.RowCount = 3;
      this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
      this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22F));
      this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
      this.tableLayoutPanel1.Size = new System.Drawing.Size(416, 73);
      this.tableLayoutPanel1.TabIndex = 7;
      // 
      // labelAmountTaxFree
      // 
      this.labelAmountTaxFree.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
      this.labelAmountTaxFree.AutoEllipsis = true;
      this.labelAmountTaxFree.BackColor = System.Drawing.Color.Transparent;
      this.labelAmountTaxFree.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(5)))), ((int)(((byte)(5)))), ((int)(((byte)(5)))));
      this.labelAmountTaxFree.Location = new System.Drawing.Point(3, 4);
      this.labelAmountTaxFree.Name = "labelAmountTaxFree";
      this.labelAmountTaxFree.Size = new System.Drawing.Size(310, 21);
      this.labelAmountTaxFree.TabIndex = 1;
      this.labelAmountTaxFree.Text = "Amount Tax Free:";
      this.labelAmountTaxFree.TextAlign = ContentAlignment.MiddleRight;
      // 
      // labelTaxAmount
      // 
      this.labelTaxAmount.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
      this.labelTaxAmount.AutoEllipsis = true;
      this.labelTaxAmount.BackColor = System.Drawing.Color.Transparent;
      this.labelTaxAmount.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(5)))), ((int)(((byte)(5)))), ((int)(((byte)(5)))));
      this.labelTaxAmount.Location = new System.Drawing.Point(3, 26);
      this.labelTaxAmount.Name = "labelTaxAmount";
      this.labelTaxAmount.Size = new System.Drawing.Size(310, 21);
      this.labelTaxAmount.TabIndex = 3;
      this.labelTaxAmount.Text = "Tax Amount:";
      this.labelTaxAmount.TextAlign = ContentAlignment.MiddleRight;
      // 
      // labelTaxAmountValue
      // 
      this.labelTaxAmountValue.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
      this.labelTaxAmountValue.AutoEllipsis = true;
      this.labelTaxAmountValue.BackColor = System.Drawing.Color.Transparent;
      this.labelTaxAmountValue.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(5)))), ((int)(((byte)(5)))), ((int)(((byte)(5)))));
      this.labelTaxAmountValue.Location = new System.Drawing.Point(325, 26);
      this.labelTaxAmountValue.Name = "labelTaxAmountValue";
      this.labelTaxAmountValue.Size = new System.Drawing.Size(88, 21);
      this.labelTaxAmountValue.TabIndex = 4;
      this.labelTaxAmountValue.Text = "0,00 €";
      this.labelTaxAmountValue.TextAlign = ContentAlignment.MiddleRight;
      // 
      // labelAmountTaxFreeValue
      // 
      this.labelAmountTaxFreeValue.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
      this.labelAmountTaxFreeValue.AutoEllipsis = true;
      this.labelAmountTaxFreeValue.BackColor = System.Drawing.Color.Transparent;
      this.labelAmountTaxFreeValue.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(5)))), ((int)(((byte)(5)))), ((int)(((byte)(5)))));
      this.labelAmountTaxFreeValue.Location = new System.Drawing.Point(319, 4);
      this.labelAmountTaxFreeValue.Name = "labelAmountTaxFreeValue";
      this.labelAmountTaxFreeValue.Size = new System.Drawing.Size(94, 21);
      this.labelAmountTaxFreeValue.TabIndex = 2;
      this.labelAmountTaxFreeValue.Text = "0,00 €";
      this.labelAmountTaxFreeValue.TextAlign = ContentAlignment.MiddleRight;
      // 
      // labelAmountWithTaxValue
      // 
      this.labelAmountWithTaxValue.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
      this.labelAmountWithTaxValue.AutoEllipsis = true;
      this.labelAmountWithTaxValue.BackColor = System.Drawing.Color.Transparent;
      this.labelAmountWithTaxValue.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(5)))), ((int)(((byte)(5)))), ((int)(((byte)(5)))));
      this.labelAmountWithTaxValue.Location = new System.Drawing.Point(319, 52);
      this.labelAmountWithTaxValue.Name = "labelAmountWithTaxValue";
      this.labelAmountWithTaxValue.Size = new System.Drawing.Size(94, 21);
      this.labelAmountWithTaxValue.TabIndex = 1;
      this.labelAmountWithTaxValue.Text = "0,00 €";
      this.labelAmountWithTaxValue.TextAlign = ContentAlignment.MiddleRight;
      // 
      // labelAmountWithTax
      // 
      this.labelAmountWithTax.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left) | AnchorStyles.Right)));
      this.labelAmountWithTax.AutoEllipsis = true;
      this.labelAmountWithTax.BackColor = System.Drawing.Color.Transparent;
      this.labelAmountWithTax.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(5)))), ((int)(((byte)(5)))), ((int)(((byte)(5)))));
      this.labelAmountWithTax.Location = new System.Drawing.Point(3, 52);
      this.labelAmountWithTax.Name = "labelAmountWithTax";
      this.labelAmountWithTax.Size = new System.Drawing.Size(310, 21);
      this.labelAmountWithTax.TabIndex = 0;
      this.labelAmountWithTax.Text = "Amount with Tax:";
      this.labelAmountWithTax.TextAlign = ContentAlignment.MiddleRight;
      // 
      // treeViewItems
      // 
      this.treeViewItems.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right)));
      this.treeViewItems.BorderStyle = BorderStyle.None;
      this.treeViewItems.ImageIndex = 0;
      this.treeViewItems.ImageList = this.treeViewItemImageList;
      this.treeViewItems.Location = new System.Drawing.Point(0, 0);
      this.treeViewItems.Name = "treeViewItems";
      this.treeViewItems.SelectedImageIndex = 0;
      this.treeViewItems.Size = new System.Drawing.Size(416, 452);
      this.treeViewItems.TabIndex = 6;
      this.treeViewItems.AfterSelect += new TreeViewEventHandler(this.treeViewItems_AfterSelect);
      // 
      // treeViewItemImageList
      // 
      this.treeViewItemImageList.ColorDepth = ColorDepth.Depth32Bit;
      this.treeViewItemImageList.ImageSize = new System.Drawing.Size(16, 16);
      this.treeViewItemImageList.TransparentColor = System.Drawing.Color.Transparent;
      // 
      // splitterGrid
      // 
      this.splitterGrid.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("splitterGrid.BackgroundImage")));
      this.splitterGrid.Dock = DockStyle.Right;
      this.splitterGrid.ImageHorizontalDown = ((System.Drawing.Image)(resources.GetObject("splitterGrid.ImageHorizontalDown")));
      this.splitterGrid.ImageHorizontalUp = ((System.Drawing.Image)(resources.GetObject("splitterGrid.ImageHorizontalUp")));
      this.splitterGrid.ImageVerticalLeft = ((System.Drawing.Image)(resources.GetObject("splitterGrid.ImageVerticalLeft")));
      this.splitterGrid.ImageVerticalRight = ((System.Drawing.Image)(resources.GetObject("splitterGrid.ImageVerticalRight")));
      this.splitterGrid.ImeMode = ImeMode.NoControl;
      this.splitterGrid.Location = new System.Drawing.Point(420, 0);
      this.splitterGrid.MinSize = 0;
      this.splitterGrid.Name = "splitterGrid";
      this.splitterGrid.ShadowColor = System.Drawing.Color.FromArgb(((int)(((byte)(31)))), ((int)(((byte)(60)))), ((int)(((byte)(97)))));
      this.splitterGrid.Size = new System.Drawing.Size(5, 535);
      this.splitterGrid.TabIndex = 4;
      this.splitterGrid.TabStop = false;
      this.splitterGrid.SplitterMoved += new System.Windows.Forms.SplitterEventHandler(this.splitterGrid_SplitterMoved);
      // 
      // panelBrowser
      // 
      this.panelBrowser.Controls.Add(this.panelBrowserBorders);
      this.panelBrowser.Dock = DockStyle.Right;
      this.panelBrowser.Location = new System.Drawing.Point(425, 0);
      this.panelBrowser.Name = "panelBrowser";
      this.panelBrowser.Size = new System.Drawing.Size(411, 535);
      this.panelBrowser.TabIndex = 12;
      // 
      // panelBrowserBorders
      // 
      this.panelBrowserBorders.BorderStyle = BorderStyle.FixedSingle;
      this.panelBrowserBorders.Controls.Add(this.reportViewer);
      this.panelBrowserBorders.Dock = DockStyle.Fill;
      this.panelBrowserBorders.Location = new System.Drawing.Point(0, 0);
      this.panelBrowserBorders.Name = "panelBrowserBorders";
      this.panelBrowserBorders.Size = new System.Drawing.Size(411, 535);
      this.panelBrowserBorders.TabIndex = 1;
      // 
      // reportViewer
      // 
      this.reportViewer.ActionButtonsLocation = TorvoZo.Windows.Forms.ReportViewerControl.ActionButtonsLocationEnum.TopLefttoBottomLeft;
      this.reportViewer.Cursor = System.Windows.Forms.Cursors.Default;
      this.reportViewer.Dock = DockStyle.Fill;
      this.reportViewer.Location = new System.Drawing.Point(0, 0);
      this.reportViewer.Name = "reportViewer";
      this.reportViewer.ReportDocument = null;
      this.reportViewer.Size = new System.Drawing.Size(409, 533);
      this.reportViewer.TabIndex = 0;
      // 
      // panelGridButton
      // 
      this.panelGridButton.Controls.Add(this.toolStripProducts);
      this.panelGridButton.Dock = DockStyle.Right;
      this.panelGridButton.Location = new System.Drawing.Point(836, 0);
      this.panelGridButton.Name = "panelGridButton";
      this.panelGridButton.Size = new System.Drawing.Size(58, 535);
      this.panelGridButton.TabIndex = 1;
      // 
      // toolStripProducts
      // 
      this.toolStripProducts.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Right)));
      this.toolStripProducts.AutoSize = false;
      this.toolStripProducts.BackColor = System.Drawing.SystemColors.Control;
      this.toolStripProducts.Dock = DockStyle.None;
      this.toolStripProducts.GripStyle = ToolStripGripStyle.Hidden;
      this.toolStripProducts.Items.AddRange(new ToolStripItem[] {
            this.buttonEditOperations,
            this.buttonEditB2CCustomer,
            this.toolStripConformitySeparator,
            this.buttonSetConformity,
            this.buttonSetConformityUnChecked,
            this.buttonSetConformityChecked,
            this.buttonSetConformityInvalid,
            this.buttonSetConformityBlocked});
      this.toolStripProducts.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow;
      this.toolStripProducts.Location = new System.Drawing.Point(5, 2);
      this.toolStripProducts.Name = "toolStripProducts";
      this.toolStripProducts.RenderMode = ToolStripRenderMode.System;
      this.toolStripProducts.Size = new System.Drawing.Size(50, 537);
      this.toolStripProducts.Stretch = true;
      this.toolStripProducts.TabIndex = 1;
      // 
      // buttonEditOperations
      // 
      this.buttonEditOperations.DisplayStyle = ToolStripItemDisplayStyle.Image;
      this.buttonEditOperations.Image = ((System.Drawing.Image)(resources.GetObject("buttonEditOperations.Image")));
      this.buttonEditOperations.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
      this.buttonEditOperations.ImageScaling = ToolStripItemImageScaling.None;
      this.buttonEditOperations.ImageTransparentColor = System.Drawing.Color.Transparent;
      this.buttonEditOperations.Name = "buttonEditOperations";
      this.buttonEditOperations.Size = new System.Drawing.Size(48, 36);
      this.buttonEditOperations.ToolTipText = "Edit products";
      this.buttonEditOperations.Click += new System.EventHandler(this.buttonEditOperations_Click);
      // 
      // buttonEditB2CCustomer
      // 
      this.buttonEditB2CCustomer.DisplayStyle = ToolStripItemDisplayStyle.Image;
      this.buttonEditB2CCustomer.Image = ((System.Drawing.Image)(resources.GetObject("buttonEditB2CCustomer.Image")));
      this.buttonEditB2CCustomer.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
      this.buttonEditB2CCustomer.ImageScaling = ToolStripItemImageScaling.None;
      this.buttonEditB2CCustomer.ImageTransparentColor = System.Drawing.Color.Transparent;
      this.buttonEditB2CCustomer.Name = "buttonEditB2CCustomer";
      this.buttonEditB2CCustomer.Size = new System.Drawing.Size(48, 36);
      this.buttonEditB2CCustomer.ToolTipText = "Edit B2CCustomer";
      this.buttonEditB2CCustomer.Click += new System.EventHandler(this.buttonEditB2CCustomer_Click);
      // 
      // toolStripConformitySeparator
      // 
      this.toolStripConformitySeparator.Name = "toolStripConformitySeparator";
      this.toolStripConformitySeparator.Size = new System.Drawing.Size(48, 6);
      // 
      // buttonSetConformity
      // 
      this.buttonSetConformity.DisplayStyle = ToolStripItemDisplayStyle.Image;
      this.buttonSetConformity.Image = ((System.Drawing.Image)(resources.GetObject("buttonSetConformity.Image")));
      this.buttonSetConformity.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
      this.buttonSetConformity.ImageScaling = ToolStripItemImageScaling.None;
      this.buttonSetConformity.ImageTransparentColor = System.Drawing.Color.Transparent;
      this.buttonSetConformity.Name = "buttonSetConformity";
      this.buttonSetConformity.Size = new System.Drawing.Size(48, 36);
      this.buttonSetConformity.ToolTipText = "Change conformity";
      // 
      // buttonSetConformityUnChecked
      // 
      this.buttonSetConformityUnChecked.DisplayStyle = ToolStripItemDisplayStyle.Image;
      this.buttonSetConformityUnChecked.Image = ((System.Drawing.Image)(resources.GetObject("buttonSetConformityUnChecked.Image")));
      this.buttonSetConformityUnChecked.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
      this.buttonSetConformityUnChecked.ImageScaling = ToolStripItemImageScaling.None;
      this.buttonSetConformityUnChecked.ImageTransparentColor = System.Drawing.Color.Transparent;
      this.buttonSetConformityUnChecked.Name = "buttonSetConformityUnChecked";
      this.buttonSetConformityUnChecked.Size = new System.Drawing.Size(48, 36);
      this.buttonSetConformityUnChecked.ToolTipText = "Set conformity invalid";
      this.buttonSetConformityUnChecked.Click += new System.EventHandler(this.buttonSetConformityUnChecked_Click);
      // 
      // buttonSetConformityChecked
      // 
      this.buttonSetConformityChecked.DisplayStyle = ToolStripItemDisplayStyle.Image;
      this.buttonSetConformityChecked.Image = ((System.Drawing.Image)(resources.GetObject("buttonSetConformityChecked.Image")));
      this.buttonSetConformityChecked.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
      this.buttonSetConformityChecked.ImageScaling = ToolStripItemImageScaling.None;
      this.buttonSetConformityChecked.ImageTransparentColor = System.Drawing.Color.Transparent;
      this.buttonSetConformityChecked.Name = "buttonSetConformityChecked";
      this.buttonSetConformityChecked.Size = new System.Drawing.Size(48, 36);
      this.buttonSetConformityChecked.ToolTipText = "Set conformity checked";
      this.buttonSetConformityChecked.Click += new System.EventHandler(this.buttonSetConformityChecked_Click);
      // 
      // buttonSetConformityInvalid
      // 
      this.buttonSetConformityInvalid.DisplayStyle = ToolStripItemDisplayStyle.Image;
      this.buttonSetConformityInvalid.Image = ((System.Drawing.Image)(resources.GetObject("buttonSetConformityInvalid.Image")));
      this.buttonSetConformityInvalid.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
      this.buttonSetConformityInvalid.ImageScaling = ToolStripItemImageScaling.None;
      this.buttonSetConformityInvalid.ImageTransparentColor = System.Drawing.Color.Magenta;
      this.buttonSetConformityInvalid.Name = "buttonSetConformityInvalid";
      this.buttonSetConformityInvalid.Size = new System.Drawing.Size(48, 36);
      this.buttonSetConformityInvalid.Click += new System.EventHandler(this.buttonSetConformityInvalid_Click);
      // 
      // buttonSetConformityBlocked
      // 
      this.buttonSetConformityBlocked.DisplayStyle = ToolStripItemDisplayStyle.Image;
      this.buttonSetConformityBlocked.Image = ((System.Drawing.Image)(resources.GetObject("buttonSetConformityBlocked.Image")));
      this.buttonSetConformityBlocked.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
      this.buttonSetConformityBlocked.ImageScaling = ToolStripItemImageScaling.None;
      this.buttonSetConformityBlocked.ImageTransparentColor = System.Drawing.Color.Transparent;
      this.buttonSetConformityBlocked.Name = "buttonSetConformityBlocked";
      this.buttonSetConformityBlocked.Size = new System.Drawing.Size(48, 36);
      this.buttonSetConformityBlocked.ToolTipText = "Set conformity invalid";
      this.buttonSetConformityBlocked.Click += new System.EventHandler(this.buttonSetConformityBlocked_Click);
      // 
      // timerCheckingReport
      // 
      this.timerCheckingReport.Interval = minNodeSelectionDelay;
      this.timerCheckingReport.Tick += new System.EventHandler(this.timerCheckingReport_Tick);
      // 
      // PropertySheetOrder
      // 
      this.AutoScaleMode = AutoScaleMode.Inherit;
      this.Name = "PropertySheetOrder";
      this.Size = new System.Drawing.Size(902, 605);
      this.Load += new System.EventHandler(this.PropertySheetOrder_Load);
      this.panelUserControl.ResumeLayout(false);
      this.tabControl.ResumeLayout(false);
      this.tabPageFeatures.ResumeLayout(false);
      this.tableLayoutPanelFeatures.ResumeLayout(false);
      this.groupBoxIdentification.ResumeLayout(false);
      this.tableLayoutPanelIdentification.ResumeLayout(false);
      this.panelIdentification1.ResumeLayout(false);
      this.panelIdentification1.PerformLayout();
      this.mandatoryPanelB2CCustomer.ResumeLayout(false);
      this.panelIdentification2.ResumeLayout(false);
      this.panelIdentification2.PerformLayout();
      this.groupBoxOrderStatus.ResumeLayout(false);
      this.tableLayoutPanelOrderStatus.ResumeLayout(false);
      this.panelOrderStatus1.ResumeLayout(false);
      this.panelOrderStatus1.PerformLayout();
      this.panelOrderStatus2.ResumeLayout(false);
      this.panelOrderStatus2.PerformLayout();
      this.groupBoxOrderDelivery.ResumeLayout(false);
      this.tableLayoutPanelOrderDelivery.ResumeLayout(false);
      this.panelDeliveryDate.ResumeLayout(false);
      this.panelDeliveryDate.PerformLayout();
      this.panelAddress.ResumeLayout(false);
      this.panelAddress.PerformLayout();
      this.panelHomeDelivery.ResumeLayout(false);
      this.panelHomeDelivery.PerformLayout();
      this.panelTown.ResumeLayout(false);
      this.panelTown.PerformLayout();
      this.panelDeliveryContact.ResumeLayout(false);
      this.panelDeliveryContact.PerformLayout();
      this.tabPageOperations.ResumeLayout(false);
      this.panelProductList.ResumeLayout(false);
      this.panelGrid.ResumeLayout(false);
      this.panelGridFooter.ResumeLayout(false);
      this.tableLayoutPanel1.ResumeLayout(false);
      this.panelBrowser.ResumeLayout(false);
      this.panelBrowserBorders.ResumeLayout(false);
      this.panelGridButton.ResumeLayout(false);
      this.toolStripProducts.ResumeLayout(false);
      this.toolStripProducts.PerformLayout();
      this.ResumeLayout(false);

    }
    #endregion
  }
}

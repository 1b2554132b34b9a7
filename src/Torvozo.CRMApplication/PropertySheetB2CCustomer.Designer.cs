using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using System.Resources;
using CrystalDecisions.CrystalReports.Engine;

using Torvozo.Services;
using Torvozo.Application;
using Torvozo.CRMServices;

namespace Torvozo.CRMApplication
{
	internal partial class PropertySheetB2CCustomer : PropertySheetControl
	{
		private void InitializeComponent() 
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(PropertySheetB2CCustomer));
			tabControl = new System.Windows.Forms.TabControl();
			tabPageFeatures = new System.Windows.Forms.TabPage();
			tableLayoutPanelFeatures = new System.Windows.Forms.TableLayoutPanel();
			groupBoxPersonalInformation = new System.Windows.Forms.GroupBox();
			checkBoxBirthDateUnknown = new System.Windows.Forms.CheckBox();
			massEditionLabelHeading = new TorvoZo.Windows.Forms.MassEditionLabel();
			mandatoryPanelName = new TorvoZo.Windows.Forms.MandatoryPanel();
			textBoxName = new System.Windows.Forms.TextBox();
			dateTimePickerBirthDate = new System.Windows.Forms.DateTimePicker();
			oneToOneRelationHeading = new TorvoZo.Windows.Forms.OneToOneRelation();
			radioButtonMale = new System.Windows.Forms.RadioButton();
			radioButtonFemale = new System.Windows.Forms.RadioButton();
			textBoxFirstName = new System.Windows.Forms.TextBox();
			massEditionLabelKind = new TorvoZo.Windows.Forms.MassEditionLabel();
			massEditionLabelNationality = new TorvoZo.Windows.Forms.MassEditionLabel();
			massEditionLabelBirthDate = new TorvoZo.Windows.Forms.MassEditionLabel();
			massEditionLabelFirstName = new TorvoZo.Windows.Forms.MassEditionLabel();
			massEditionLabelName = new TorvoZo.Windows.Forms.MassEditionLabel();
			oneToOneRelationNationality = new TorvoZo.Windows.Forms.OneToOneRelation();
			groupBoxMailing = new System.Windows.Forms.GroupBox();
			checkBoxThirdPartMailing = new System.Windows.Forms.CheckBox();
			checkBoxCommercialOffers = new System.Windows.Forms.CheckBox();
			checkBoxMailingAllowed = new System.Windows.Forms.CheckBox();
			massEditionLabelMailingAllowed = new TorvoZo.Windows.Forms.MassEditionLabel();
			groupBoxContactInformation = new System.Windows.Forms.GroupBox();
			textBoxFax = new System.Windows.Forms.TextBox();
			textBoxMobilePhone = new System.Windows.Forms.TextBox();
			textBoxPhone = new System.Windows.Forms.TextBox();
			massEditionLabelEMail = new TorvoZo.Windows.Forms.MassEditionLabel();
			massEditionLabelFax = new TorvoZo.Windows.Forms.MassEditionLabel();
			massEditionLabelMobilePhone = new TorvoZo.Windows.Forms.MassEditionLabel();
			tableLayoutPanelMail = new System.Windows.Forms.TableLayoutPanel();
			buttonSend = new System.Windows.Forms.Button();
			textBoxEMail = new System.Windows.Forms.TextBox();
			massEditionLabelPhone = new TorvoZo.Windows.Forms.MassEditionLabel();
			groupBoxAddress = new System.Windows.Forms.GroupBox();
			oneToOneRelationCountry = new TorvoZo.Windows.Forms.OneToOneRelation();
			checkBoxBadAddress = new System.Windows.Forms.CheckBox();
			textBoxTown = new System.Windows.Forms.TextBox();
			textBoxZipCode = new System.Windows.Forms.TextBox();
			textBoxAddress4 = new System.Windows.Forms.TextBox();
			textBoxAddress3 = new System.Windows.Forms.TextBox();
			textBoxAddress2 = new System.Windows.Forms.TextBox();
			textBoxAddress1 = new System.Windows.Forms.TextBox();
			massEditionLabelAddress = new TorvoZo.Windows.Forms.MassEditionLabel();
			massEditionLabelCountry = new TorvoZo.Windows.Forms.MassEditionLabel();
			massEditionLabelTown = new TorvoZo.Windows.Forms.MassEditionLabel();
			massEditionLabelZipCode = new TorvoZo.Windows.Forms.MassEditionLabel();
			groupBoxPhoto = new System.Windows.Forms.GroupBox();
			panelPhoto = new System.Windows.Forms.Panel();
			buttonCapture = new System.Windows.Forms.Button();
			groupBoxGeneralInformation = new System.Windows.Forms.GroupBox();
			textBoxComment = new System.Windows.Forms.TextBox();
			massEditionLabelComment = new TorvoZo.Windows.Forms.MassEditionLabel();
			textBoxExternalRef = new System.Windows.Forms.TextBox();
			massEditionLabelExternalRef = new TorvoZo.Windows.Forms.MassEditionLabel();
			textBoxInternalRef = new System.Windows.Forms.TextBox();
			massEditionLabelInternalRef = new TorvoZo.Windows.Forms.MassEditionLabel();
			oneToOneRelationB2BCustomer = new TorvoZo.Windows.Forms.OneToOneRelation();
			massEditionLabelB2BCustomer = new TorvoZo.Windows.Forms.MassEditionLabel();
			oneToOneRelationB2CCustomerType = new TorvoZo.Windows.Forms.OneToOneRelation();
			massEditionLabelB2CType = new TorvoZo.Windows.Forms.MassEditionLabel();
			tabPageGenericFeatures = new System.Windows.Forms.TabPage();
			panelFeatures = new System.Windows.Forms.Panel();
			tabPageFamily = new System.Windows.Forms.TabPage();
			tableLayoutPanelFamily = new System.Windows.Forms.TableLayoutPanel();
			oneToOneRelationFiliationBond = new TorvoZo.Windows.Forms.OneToOneRelation();
			oneToOneRelationFamily = new TorvoZo.Windows.Forms.OneToOneRelation();
			checkBoxFamilyHead = new System.Windows.Forms.CheckBox();
			controlReportViewerFamily = new TorvoZo.Windows.Forms.ReportViewerControl();
			massEditionLabelFiliationBond = new TorvoZo.Windows.Forms.MassEditionLabel();
			massEditionLabelStatus = new TorvoZo.Windows.Forms.MassEditionLabel();
			massEditionLabelFamily = new TorvoZo.Windows.Forms.MassEditionLabel();
			tabPageGroups = new System.Windows.Forms.TabPage();
			tableLayoutPanelGroup = new System.Windows.Forms.TableLayoutPanel();
			panelGroupChildren = new System.Windows.Forms.Panel();
			labelGroupChildren = new System.Windows.Forms.Label();
			panelGroupParents = new System.Windows.Forms.Panel();
			labelGroupParents = new System.Windows.Forms.Label();
			tabPageCards = new System.Windows.Forms.TabPage();
			cmdSelect = new System.Windows.Forms.Button();
			radioButtonSeveralCards = new System.Windows.Forms.RadioButton();
			radioButtonOneCard = new System.Windows.Forms.RadioButton();
			tabPageSaleHistory = new System.Windows.Forms.TabPage();
			controlReportViewerSaleHistory = new TorvoZo.Windows.Forms.ReportViewerControl();
			tabPageRideHistory = new System.Windows.Forms.TabPage();
			controlReportViewerRideHistory = new TorvoZo.Windows.Forms.ReportViewerControl();
			tabPageOrderHistory = new System.Windows.Forms.TabPage();
			controlReportViewerOrderHistory = new TorvoZo.Windows.Forms.ReportViewerControl();
			tabPageMilesHistory = new System.Windows.Forms.TabPage();
			controlReportViewerMilesHistory = new TorvoZo.Windows.Forms.ReportViewerControl();
			oneToNRelationB2CCustomerLinksChildren = new Torvozo.CRMApplication.OneToNRelationB2CCustomerLinks();
			oneToNRelationB2CCustomerLinksParents = new Torvozo.CRMApplication.OneToNRelationB2CCustomerLinks();
			oneToNRelationCards = new Torvozo.CRMApplication.OneToNRelationCards();
			this.panelUserControl.SuspendLayout();
			this.tabControl.SuspendLayout();
			this.tabPageFeatures.SuspendLayout();
			this.tableLayoutPanelFeatures.SuspendLayout();
			this.groupBoxPersonalInformation.SuspendLayout();
			this.mandatoryPanelName.SuspendLayout();
			this.groupBoxMailing.SuspendLayout();
			this.groupBoxContactInformation.SuspendLayout();
			this.tableLayoutPanelMail.SuspendLayout();
			this.groupBoxAddress.SuspendLayout();
			this.groupBoxPhoto.SuspendLayout();
			this.groupBoxGeneralInformation.SuspendLayout();
			this.tabPageGenericFeatures.SuspendLayout();
			this.tabPageFamily.SuspendLayout();
			this.tableLayoutPanelFamily.SuspendLayout();
			this.tabPageGroups.SuspendLayout();
			this.tableLayoutPanelGroup.SuspendLayout();
			this.panelGroupChildren.SuspendLayout();
			this.panelGroupParents.SuspendLayout();
			this.tabPageCards.SuspendLayout();
			this.tabPageSaleHistory.SuspendLayout();
			this.tabPageRideHistory.SuspendLayout();
			this.tabPageOrderHistory.SuspendLayout();
			this.tabPageMilesHistory.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelUserControl
			// 
			this.panelUserControl.Controls.Add(this.tabControl);
			this.panelUserControl.Size = new System.Drawing.Size(915, 498);
			// 
			// tabControl
			// 
			this.tabControl.Controls.Add(this.tabPageFeatures);
			this.tabControl.Controls.Add(this.tabPageGenericFeatures);
			this.tabControl.Controls.Add(this.tabPageFamily);
			this.tabControl.Controls.Add(this.tabPageGroups);
			this.tabControl.Controls.Add(this.tabPageCards);
			this.tabControl.Controls.Add(this.tabPageSaleHistory);
			this.tabControl.Controls.Add(this.tabPageRideHistory);
			this.tabControl.Controls.Add(this.tabPageOrderHistory);
			this.tabControl.Controls.Add(this.tabPageMilesHistory);
			this.tabControl.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tabControl.Location = new System.Drawing.Point(0, 0);
			this.tabControl.Name = "tabControl";
			this.tabControl.Padding = new System.Drawing.Point(20, 8);
			this.tabControl.SelectedIndex = 0;
			this.tabControl.Size = new System.Drawing.Size(915, 498);
			this.tabControl.TabIndex = 0;
			this.tabControl.Selecting += new System.Windows.Forms.TabControlCancelEventHandler(this.tabControl_Selecting);
			// 
			// tabPageFeatures
			// 
			this.tabPageFeatures.BackColor = System.Drawing.Color.Transparent;
			this.tabPageFeatures.Controls.Add(this.tableLayoutPanelFeatures);
			this.tabPageFeatures.Location = new System.Drawing.Point(4, 32);
			this.tabPageFeatures.Name = "tabPageFeatures";
			this.tabPageFeatures.Size = new System.Drawing.Size(907, 462);
			this.tabPageFeatures.TabIndex = 0;
			this.tabPageFeatures.Text = "Features";
			this.tabPageFeatures.UseVisualStyleBackColor = true;
			// 
			// tableLayoutPanelFeatures
			// 
			this.tableLayoutPanelFeatures.BackColor = System.Drawing.SystemColors.Control;
			this.tableLayoutPanelFeatures.ColumnCount = 3;
			this.tableLayoutPanelFeatures.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			this.tableLayoutPanelFeatures.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 123F));
			this.tableLayoutPanelFeatures.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
			this.tableLayoutPanelFeatures.Controls.Add(this.groupBoxPersonalInformation, 0, 0);
			this.tableLayoutPanelFeatures.Controls.Add(this.groupBoxMailing, 0, 4);
			this.tableLayoutPanelFeatures.Controls.Add(this.groupBoxContactInformation, 0, 3);
			this.tableLayoutPanelFeatures.Controls.Add(this.groupBoxAddress, 1, 2);
			this.tableLayoutPanelFeatures.Controls.Add(this.groupBoxPhoto, 1, 0);
			this.tableLayoutPanelFeatures.Controls.Add(this.groupBoxGeneralInformation, 2, 0);
			this.tableLayoutPanelFeatures.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelFeatures.Location = new System.Drawing.Point(0, 0);
			this.tableLayoutPanelFeatures.Margin = new System.Windows.Forms.Padding(0);
			this.tableLayoutPanelFeatures.Name = "tableLayoutPanelFeatures";
			this.tableLayoutPanelFeatures.RowCount = 7;
			this.tableLayoutPanelFeatures.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 187F));
			this.tableLayoutPanelFeatures.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8F));
			this.tableLayoutPanelFeatures.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22F));
			this.tableLayoutPanelFeatures.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 130F));
			this.tableLayoutPanelFeatures.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 69F));
			this.tableLayoutPanelFeatures.RowStyles.Add(new System.Windows.Forms.RowStyle());
			this.tableLayoutPanelFeatures.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 43F));
			this.tableLayoutPanelFeatures.Size = new System.Drawing.Size(907, 462);
			this.tableLayoutPanelFeatures.TabIndex = 0;
			// 
			// groupBoxPersonalInformation
			// 
			this.groupBoxPersonalInformation.Controls.Add(this.checkBoxBirthDateUnknown);
			this.groupBoxPersonalInformation.Controls.Add(this.massEditionLabelHeading);
			this.groupBoxPersonalInformation.Controls.Add(this.mandatoryPanelName);
			this.groupBoxPersonalInformation.Controls.Add(this.dateTimePickerBirthDate);
			this.groupBoxPersonalInformation.Controls.Add(this.oneToOneRelationHeading);
			this.groupBoxPersonalInformation.Controls.Add(this.radioButtonMale);
			this.groupBoxPersonalInformation.Controls.Add(this.radioButtonFemale);
			this.groupBoxPersonalInformation.Controls.Add(this.textBoxFirstName);
			this.groupBoxPersonalInformation.Controls.Add(this.massEditionLabelKind);
			this.groupBoxPersonalInformation.Controls.Add(this.massEditionLabelNationality);
			this.groupBoxPersonalInformation.Controls.Add(this.massEditionLabelBirthDate);
			this.groupBoxPersonalInformation.Controls.Add(this.massEditionLabelFirstName);
			this.groupBoxPersonalInformation.Controls.Add(this.massEditionLabelName);
			this.groupBoxPersonalInformation.Controls.Add(this.oneToOneRelationNationality);
			this.groupBoxPersonalInformation.Dock = System.Windows.Forms.DockStyle.Fill;
			this.groupBoxPersonalInformation.Location = new System.Drawing.Point(3, 3);
			this.groupBoxPersonalInformation.Name = "groupBoxPersonalInformation";
			this.tableLayoutPanelFeatures.SetRowSpan(this.groupBoxPersonalInformation, 3);
			this.groupBoxPersonalInformation.Size = new System.Drawing.Size(386, 211);
			this.groupBoxPersonalInformation.TabIndex = 0;
			this.groupBoxPersonalInformation.TabStop = false;
			this.groupBoxPersonalInformation.Text = "Personnal Information";
			this.groupBoxPersonalInformation.Layout += new LayoutEventHandler(this.groupBoxPersonalInformation_Layout);
			this.groupBoxPersonalInformation.Resize += new EventHandler(this.groupBoxPersonalInformation_Resize);
			// 
			// checkBoxBirthDateUnknown
			// 
			this.checkBoxBirthDateUnknown.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.checkBoxBirthDateUnknown.AutoSize = true;
			this.checkBoxBirthDateUnknown.Checked = true;
			this.checkBoxBirthDateUnknown.CheckState = System.Windows.Forms.CheckState.Checked;
			this.checkBoxBirthDateUnknown.Location = new System.Drawing.Point(112, 77);
			this.checkBoxBirthDateUnknown.Name = "checkBoxBirthDateUnknown";
			this.checkBoxBirthDateUnknown.Size = new System.Drawing.Size(70, 17);
			this.checkBoxBirthDateUnknown.TabIndex = 4;
			this.checkBoxBirthDateUnknown.Text = "Unknown";
			this.checkBoxBirthDateUnknown.UseVisualStyleBackColor = true;
			this.checkBoxBirthDateUnknown.CheckedChanged += new System.EventHandler(this.checkBoxBirthDateUnknown_CheckedChanged);
			// 
			// massEditionLabelHeading
			// 
			this.massEditionLabelHeading.AutoSize = true;
			this.massEditionLabelHeading.Location = new System.Drawing.Point(6, 184);
			this.massEditionLabelHeading.Name = "massEditionLabelHeading";
			this.massEditionLabelHeading.Size = new System.Drawing.Size(50, 13);
			this.massEditionLabelHeading.TabIndex = 2;
			this.massEditionLabelHeading.Text = "Heading:";
			this.massEditionLabelHeading.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// mandatoryPanelName
			// 
			this.mandatoryPanelName.AutoSize = true;
			this.mandatoryPanelName.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			this.mandatoryPanelName.Controls.Add(this.textBoxName);
			this.mandatoryPanelName.Location = new System.Drawing.Point(112, 17);
			this.mandatoryPanelName.Name = "mandatoryPanelName";
			this.mandatoryPanelName.Padding = new System.Windows.Forms.Padding(2);
			this.mandatoryPanelName.Size = new System.Drawing.Size(270, 25);
			this.mandatoryPanelName.TabIndex = 1;
			// 
			// textBoxName
			// 
			this.textBoxName.Location = new System.Drawing.Point(2, 2);
			this.textBoxName.Margin = new System.Windows.Forms.Padding(0);
			this.textBoxName.Name = "textBoxName";
			this.textBoxName.Size = new System.Drawing.Size(266, 21);
			this.textBoxName.TabIndex = 0;
			this.textBoxName.TextChanged += new System.EventHandler(this.textBoxSurname_TextChanged);
			// 
			// dateTimePickerBirthDate
			// 
			this.dateTimePickerBirthDate.Enabled = false;
			this.dateTimePickerBirthDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
			this.dateTimePickerBirthDate.Location = new System.Drawing.Point(112, 98);
			this.dateTimePickerBirthDate.Name = "dateTimePickerBirthDate";
			this.dateTimePickerBirthDate.Size = new System.Drawing.Size(90, 21);
			this.dateTimePickerBirthDate.TabIndex = 5;
			this.dateTimePickerBirthDate.ValueChanged += new System.EventHandler(this.dateTimePickerBirthDate_ValueChanged);
			// 
			// oneToOneRelationHeading
			// 
			this.oneToOneRelationHeading.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.oneToOneRelationHeading.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationHeading.ButtonBrowseImage")));
			this.oneToOneRelationHeading.ButtonBrowseVisible = false;
			this.oneToOneRelationHeading.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationHeading.ButtonEditImage")));
			this.oneToOneRelationHeading.ButtonEditVisible = false;
			this.oneToOneRelationHeading.Font = new System.Drawing.Font("Tahoma", 8.25F);
			this.oneToOneRelationHeading.Location = new System.Drawing.Point(112, 184);
			this.oneToOneRelationHeading.Name = "oneToOneRelationHeading";
			this.oneToOneRelationHeading.SelectedObject = null;
			this.oneToOneRelationHeading.Size = new System.Drawing.Size(268, 21);
			this.oneToOneRelationHeading.TabIndex = 3;
			this.oneToOneRelationHeading.WithNullObject = false;
			this.oneToOneRelationHeading.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationHeading_SelectedObjectChanged);
			// 
			// radioButtonMale
			// 
			this.radioButtonMale.AutoSize = true;
			this.radioButtonMale.Location = new System.Drawing.Point(209, 152);
			this.radioButtonMale.Name = "radioButtonMale";
			this.radioButtonMale.Size = new System.Drawing.Size(47, 17);
			this.radioButtonMale.TabIndex = 10;
			this.radioButtonMale.TabStop = true;
			this.radioButtonMale.Text = "Male";
			this.radioButtonMale.UseVisualStyleBackColor = true;
			this.radioButtonMale.CheckedChanged += new System.EventHandler(this.radioButtonMale_CheckedChanged);
			// 
			// radioButtonFemale
			// 
			this.radioButtonFemale.AutoSize = true;
			this.radioButtonFemale.Location = new System.Drawing.Point(112, 152);
			this.radioButtonFemale.Name = "radioButtonFemale";
			this.radioButtonFemale.Size = new System.Drawing.Size(59, 17);
			this.radioButtonFemale.TabIndex = 9;
			this.radioButtonFemale.TabStop = true;
			this.radioButtonFemale.Text = "Female";
			this.radioButtonFemale.UseVisualStyleBackColor = true;
			this.radioButtonFemale.CheckedChanged += new System.EventHandler(this.radioButtonFemale_CheckedChanged);
			// 
			// textBoxFirstName
			// 
			this.textBoxFirstName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxFirstName.Location = new System.Drawing.Point(112, 48);
			this.textBoxFirstName.Name = "textBoxFirstName";
			this.textBoxFirstName.Size = new System.Drawing.Size(268, 21);
			this.textBoxFirstName.TabIndex = 2;
			this.textBoxFirstName.TextChanged += new System.EventHandler(this.textBoxFirstName_TextChanged);
			// 
			// massEditionLabelKind
			// 
			this.massEditionLabelKind.AutoSize = true;
			this.massEditionLabelKind.Location = new System.Drawing.Point(6, 154);
			this.massEditionLabelKind.Name = "massEditionLabelKind";
			this.massEditionLabelKind.Size = new System.Drawing.Size(31, 13);
			this.massEditionLabelKind.TabIndex = 8;
			this.massEditionLabelKind.Text = "Kind:";
			this.massEditionLabelKind.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// massEditionLabelNationality
			// 
			this.massEditionLabelNationality.AutoSize = true;
			this.massEditionLabelNationality.Location = new System.Drawing.Point(6, 129);
			this.massEditionLabelNationality.Name = "massEditionLabelNationality";
			this.massEditionLabelNationality.Size = new System.Drawing.Size(62, 13);
			this.massEditionLabelNationality.TabIndex = 6;
			this.massEditionLabelNationality.Text = "Nationality:";
			this.massEditionLabelNationality.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// massEditionLabelBirthDate
			// 
			this.massEditionLabelBirthDate.AutoSize = true;
			this.massEditionLabelBirthDate.Location = new System.Drawing.Point(6, 78);
			this.massEditionLabelBirthDate.Name = "massEditionLabelBirthDate";
			this.massEditionLabelBirthDate.Size = new System.Drawing.Size(59, 13);
			this.massEditionLabelBirthDate.TabIndex = 3;
			this.massEditionLabelBirthDate.Text = "Birth Date:";
			this.massEditionLabelBirthDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// massEditionLabelFirstName
			// 
			this.massEditionLabelFirstName.AutoSize = true;
			this.massEditionLabelFirstName.Location = new System.Drawing.Point(6, 51);
			this.massEditionLabelFirstName.Name = "massEditionLabelFirstName";
			this.massEditionLabelFirstName.Size = new System.Drawing.Size(62, 13);
			this.massEditionLabelFirstName.TabIndex = 1;
			this.massEditionLabelFirstName.Text = "First Name:";
			this.massEditionLabelFirstName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// massEditionLabelName
			// 
			this.massEditionLabelName.AutoSize = true;
			this.massEditionLabelName.Location = new System.Drawing.Point(6, 23);
			this.massEditionLabelName.Name = "massEditionLabelName";
			this.massEditionLabelName.Size = new System.Drawing.Size(38, 13);
			this.massEditionLabelName.TabIndex = 0;
			this.massEditionLabelName.Text = "Name:";
			this.massEditionLabelName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// oneToOneRelationNationality
			// 
			this.oneToOneRelationNationality.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.oneToOneRelationNationality.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationNationality.ButtonBrowseImage")));
			this.oneToOneRelationNationality.ButtonBrowseVisible = false;
			this.oneToOneRelationNationality.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationNationality.ButtonEditImage")));
			this.oneToOneRelationNationality.ButtonEditVisible = false;
			this.oneToOneRelationNationality.Font = new System.Drawing.Font("Tahoma", 8.25F);
			this.oneToOneRelationNationality.Location = new System.Drawing.Point(112, 125);
			this.oneToOneRelationNationality.Name = "oneToOneRelationNationality";
			this.oneToOneRelationNationality.SelectedObject = null;
			this.oneToOneRelationNationality.Size = new System.Drawing.Size(268, 21);
			this.oneToOneRelationNationality.TabIndex = 7;
			this.oneToOneRelationNationality.WithNullObject = false;
			this.oneToOneRelationNationality.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationNationality_SelectedObjectChanged);
			// 
			// groupBoxMailing
			// 
			this.groupBoxMailing.Controls.Add(this.checkBoxThirdPartMailing);
			this.groupBoxMailing.Controls.Add(this.checkBoxCommercialOffers);
			this.groupBoxMailing.Controls.Add(this.checkBoxMailingAllowed);
			this.groupBoxMailing.Controls.Add(this.massEditionLabelMailingAllowed);
			this.groupBoxMailing.Dock = System.Windows.Forms.DockStyle.Fill;
			this.groupBoxMailing.Location = new System.Drawing.Point(3, 350);
			this.groupBoxMailing.Name = "groupBoxMailing";
			this.groupBoxMailing.Size = new System.Drawing.Size(386, 63);
			this.groupBoxMailing.TabIndex = 2;
			this.groupBoxMailing.TabStop = false;
			this.groupBoxMailing.Text = "Mailing";
			// 
			// checkBoxThirdPartMailing
			// 
			this.checkBoxThirdPartMailing.AutoSize = true;
			this.checkBoxThirdPartMailing.Location = new System.Drawing.Point(272, 36);
			this.checkBoxThirdPartMailing.Name = "checkBoxThirdPartMailing";
			this.checkBoxThirdPartMailing.Size = new System.Drawing.Size(108, 17);
			this.checkBoxThirdPartMailing.TabIndex = 3;
			this.checkBoxThirdPartMailing.Text = "Third Part Mailing";
			this.checkBoxThirdPartMailing.UseVisualStyleBackColor = true;
			this.checkBoxThirdPartMailing.CheckedChanged += new System.EventHandler(this.checkBoxThirdPartMailing_CheckedChanged);
			// 
			// checkBoxCommercialOffers
			// 
			this.checkBoxCommercialOffers.AutoSize = true;
			this.checkBoxCommercialOffers.Location = new System.Drawing.Point(125, 36);
			this.checkBoxCommercialOffers.Name = "checkBoxCommercialOffers";
			this.checkBoxCommercialOffers.Size = new System.Drawing.Size(114, 17);
			this.checkBoxCommercialOffers.TabIndex = 2;
			this.checkBoxCommercialOffers.Text = "Commercial Offers";
			this.checkBoxCommercialOffers.UseVisualStyleBackColor = true;
			this.checkBoxCommercialOffers.CheckedChanged += new System.EventHandler(this.checkBoxCommercialOffers_CheckedChanged);
			// 
			// checkBoxMailingAllowed
			// 
			this.checkBoxMailingAllowed.AutoSize = true;
			this.checkBoxMailingAllowed.Location = new System.Drawing.Point(9, 36);
			this.checkBoxMailingAllowed.Name = "checkBoxMailingAllowed";
			this.checkBoxMailingAllowed.Size = new System.Drawing.Size(84, 17);
			this.checkBoxMailingAllowed.TabIndex = 1;
			this.checkBoxMailingAllowed.Text = "News Letter";
			this.checkBoxMailingAllowed.UseVisualStyleBackColor = true;
			this.checkBoxMailingAllowed.CheckedChanged += new System.EventHandler(this.checkBoxMailingAllowed_CheckedChanged);
			// 
			// massEditionLabelMailingAllowed
			// 
			this.massEditionLabelMailingAllowed.AutoSize = true;
			this.massEditionLabelMailingAllowed.Location = new System.Drawing.Point(6, 17);
			this.massEditionLabelMailingAllowed.Name = "massEditionLabelMailingAllowed";
			this.massEditionLabelMailingAllowed.Size = new System.Drawing.Size(63, 13);
			this.massEditionLabelMailingAllowed.TabIndex = 0;
			this.massEditionLabelMailingAllowed.Text = "Authorised:";
			this.massEditionLabelMailingAllowed.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// groupBoxContactInformation
			// 
			this.groupBoxContactInformation.Controls.Add(this.textBoxFax);
			this.groupBoxContactInformation.Controls.Add(this.textBoxMobilePhone);
			this.groupBoxContactInformation.Controls.Add(this.textBoxPhone);
			this.groupBoxContactInformation.Controls.Add(this.massEditionLabelEMail);
			this.groupBoxContactInformation.Controls.Add(this.massEditionLabelFax);
			this.groupBoxContactInformation.Controls.Add(this.massEditionLabelMobilePhone);
			this.groupBoxContactInformation.Controls.Add(this.tableLayoutPanelMail);
			this.groupBoxContactInformation.Controls.Add(this.massEditionLabelPhone);
			this.groupBoxContactInformation.Dock = System.Windows.Forms.DockStyle.Fill;
			this.groupBoxContactInformation.Location = new System.Drawing.Point(3, 220);
			this.groupBoxContactInformation.Name = "groupBoxContactInformation";
			this.groupBoxContactInformation.Size = new System.Drawing.Size(386, 124);
			this.groupBoxContactInformation.TabIndex = 1;
			this.groupBoxContactInformation.TabStop = false;
			this.groupBoxContactInformation.Text = "Contact Information";
			// 
			// textBoxFax
			// 
			this.textBoxFax.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxFax.Location = new System.Drawing.Point(112, 70);
			this.textBoxFax.Name = "textBoxFax";
			this.textBoxFax.Size = new System.Drawing.Size(268, 21);
			this.textBoxFax.TabIndex = 5;
			this.textBoxFax.TextChanged += new System.EventHandler(this.textBoxFax_TextChanged);
			// 
			// textBoxMobilePhone
			// 
			this.textBoxMobilePhone.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxMobilePhone.Location = new System.Drawing.Point(112, 43);
			this.textBoxMobilePhone.Name = "textBoxMobilePhone";
			this.textBoxMobilePhone.Size = new System.Drawing.Size(268, 21);
			this.textBoxMobilePhone.TabIndex = 3;
			this.textBoxMobilePhone.TextChanged += new System.EventHandler(this.textBoxMobilePhone_TextChanged);
			// 
			// textBoxPhone
			// 
			this.textBoxPhone.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxPhone.Location = new System.Drawing.Point(112, 17);
			this.textBoxPhone.Name = "textBoxPhone";
			this.textBoxPhone.Size = new System.Drawing.Size(268, 21);
			this.textBoxPhone.TabIndex = 1;
			this.textBoxPhone.TextChanged += new System.EventHandler(this.textBoxPhone_TextChanged);
			// 
			// massEditionLabelEMail
			// 
			this.massEditionLabelEMail.AutoSize = true;
			this.massEditionLabelEMail.Location = new System.Drawing.Point(6, 100);
			this.massEditionLabelEMail.Name = "massEditionLabelEMail";
			this.massEditionLabelEMail.Size = new System.Drawing.Size(39, 13);
			this.massEditionLabelEMail.TabIndex = 6;
			this.massEditionLabelEMail.Text = "E-Mail:";
			this.massEditionLabelEMail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// massEditionLabelFax
			// 
			this.massEditionLabelFax.AutoSize = true;
			this.massEditionLabelFax.Location = new System.Drawing.Point(6, 73);
			this.massEditionLabelFax.Name = "massEditionLabelFax";
			this.massEditionLabelFax.Size = new System.Drawing.Size(29, 13);
			this.massEditionLabelFax.TabIndex = 4;
			this.massEditionLabelFax.Text = "Fax:";
			this.massEditionLabelFax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// massEditionLabelMobilePhone
			// 
			this.massEditionLabelMobilePhone.AutoSize = true;
			this.massEditionLabelMobilePhone.Location = new System.Drawing.Point(6, 46);
			this.massEditionLabelMobilePhone.Name = "massEditionLabelMobilePhone";
			this.massEditionLabelMobilePhone.Size = new System.Drawing.Size(41, 13);
			this.massEditionLabelMobilePhone.TabIndex = 2;
			this.massEditionLabelMobilePhone.Text = "Mobile:";
			this.massEditionLabelMobilePhone.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// tableLayoutPanelMail
			// 
			this.tableLayoutPanelMail.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.tableLayoutPanelMail.ColumnCount = 2;
			this.tableLayoutPanelMail.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 74.47369F));
			this.tableLayoutPanelMail.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.52632F));
			this.tableLayoutPanelMail.Controls.Add(this.buttonSend, 1, 0);
			this.tableLayoutPanelMail.Controls.Add(this.textBoxEMail, 0, 0);
			this.tableLayoutPanelMail.Location = new System.Drawing.Point(108, 93);
			this.tableLayoutPanelMail.Name = "tableLayoutPanelMail";
			this.tableLayoutPanelMail.RowCount = 1;
			this.tableLayoutPanelMail.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
			this.tableLayoutPanelMail.Size = new System.Drawing.Size(275, 28);
			this.tableLayoutPanelMail.TabIndex = 6;
			// 
			// buttonSend
			// 
			this.buttonSend.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.buttonSend.Location = new System.Drawing.Point(207, 3);
			this.buttonSend.Name = "buttonSend";
			this.buttonSend.Size = new System.Drawing.Size(65, 21);
			this.buttonSend.TabIndex = 8;
			this.buttonSend.Text = "Send";
			this.buttonSend.UseVisualStyleBackColor = true;
			this.buttonSend.Click += new System.EventHandler(this.buttonSend_Click);
			// 
			// textBoxEMail
			// 
			this.textBoxEMail.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxEMail.Location = new System.Drawing.Point(3, 3);
			this.textBoxEMail.Name = "textBoxEMail";
			this.textBoxEMail.Size = new System.Drawing.Size(198, 21);
			this.textBoxEMail.TabIndex = 7;
			this.textBoxEMail.TextChanged += new System.EventHandler(this.textBoxEMail_TextChanged);
			// 
			// massEditionLabelPhone
			// 
			this.massEditionLabelPhone.AutoSize = true;
			this.massEditionLabelPhone.Location = new System.Drawing.Point(6, 19);
			this.massEditionLabelPhone.Name = "massEditionLabelPhone";
			this.massEditionLabelPhone.Size = new System.Drawing.Size(41, 13);
			this.massEditionLabelPhone.TabIndex = 0;
			this.massEditionLabelPhone.Text = "Phone:";
			this.massEditionLabelPhone.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// groupBoxAddress
			// 
			this.tableLayoutPanelFeatures.SetColumnSpan(this.groupBoxAddress, 2);
			this.groupBoxAddress.Controls.Add(this.oneToOneRelationCountry);
			this.groupBoxAddress.Controls.Add(this.checkBoxBadAddress);
			this.groupBoxAddress.Controls.Add(this.textBoxTown);
			this.groupBoxAddress.Controls.Add(this.textBoxZipCode);
			this.groupBoxAddress.Controls.Add(this.textBoxAddress4);
			this.groupBoxAddress.Controls.Add(this.textBoxAddress3);
			this.groupBoxAddress.Controls.Add(this.textBoxAddress2);
			this.groupBoxAddress.Controls.Add(this.textBoxAddress1);
			this.groupBoxAddress.Controls.Add(this.massEditionLabelAddress);
			this.groupBoxAddress.Controls.Add(this.massEditionLabelCountry);
			this.groupBoxAddress.Controls.Add(this.massEditionLabelTown);
			this.groupBoxAddress.Controls.Add(this.massEditionLabelZipCode);
			this.groupBoxAddress.Dock = System.Windows.Forms.DockStyle.Fill;
			this.groupBoxAddress.Location = new System.Drawing.Point(395, 198);
			this.groupBoxAddress.Name = "groupBoxAddress";
			this.tableLayoutPanelFeatures.SetRowSpan(this.groupBoxAddress, 3);
			this.groupBoxAddress.Size = new System.Drawing.Size(509, 215);
			this.groupBoxAddress.TabIndex = 5;
			this.groupBoxAddress.TabStop = false;
			// 
			// oneToOneRelationCountry
			// 
			this.oneToOneRelationCountry.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.oneToOneRelationCountry.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationCountry.ButtonBrowseImage")));
			this.oneToOneRelationCountry.ButtonBrowseVisible = false;
			this.oneToOneRelationCountry.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationCountry.ButtonEditImage")));
			this.oneToOneRelationCountry.ButtonEditVisible = false;
			this.oneToOneRelationCountry.Font = new System.Drawing.Font("Tahoma", 8.25F);
			this.oneToOneRelationCountry.Location = new System.Drawing.Point(120, 188);
			this.oneToOneRelationCountry.Name = "oneToOneRelationCountry";
			this.oneToOneRelationCountry.SelectedObject = null;
			this.oneToOneRelationCountry.Size = new System.Drawing.Size(383, 21);
			this.oneToOneRelationCountry.TabIndex = 11;
			this.oneToOneRelationCountry.WithNullObject = false;
			this.oneToOneRelationCountry.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationCountry_SelectedObjectChanged);
			// 
			// checkBoxBadAddress
			// 
			this.checkBoxBadAddress.AutoSize = true;
			this.checkBoxBadAddress.Location = new System.Drawing.Point(120, 18);
			this.checkBoxBadAddress.Name = "checkBoxBadAddress";
			this.checkBoxBadAddress.Size = new System.Drawing.Size(70, 17);
			this.checkBoxBadAddress.TabIndex = 1;
			this.checkBoxBadAddress.Text = "Unknown";
			this.checkBoxBadAddress.UseVisualStyleBackColor = true;
			this.checkBoxBadAddress.CheckedChanged += new System.EventHandler(this.checkBoxBadAddress_CheckedChanged);
			// 
			// textBoxTown
			// 
			this.textBoxTown.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxTown.Location = new System.Drawing.Point(285, 159);
			this.textBoxTown.Name = "textBoxTown";
			this.textBoxTown.Size = new System.Drawing.Size(218, 21);
			this.textBoxTown.TabIndex = 9;
			this.textBoxTown.TextChanged += new System.EventHandler(this.textBoxTown_TextChanged);
			// 
			// textBoxZipCode
			// 
			this.textBoxZipCode.Location = new System.Drawing.Point(120, 159);
			this.textBoxZipCode.Name = "textBoxZipCode";
			this.textBoxZipCode.Size = new System.Drawing.Size(70, 21);
			this.textBoxZipCode.TabIndex = 7;
			this.textBoxZipCode.TextChanged += new System.EventHandler(this.textBoxZipCode_TextChanged);
			// 
			// textBoxAddress4
			// 
			this.textBoxAddress4.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxAddress4.Location = new System.Drawing.Point(120, 119);
			this.textBoxAddress4.Name = "textBoxAddress4";
			this.textBoxAddress4.Size = new System.Drawing.Size(383, 21);
			this.textBoxAddress4.TabIndex = 5;
			this.textBoxAddress4.TextChanged += new System.EventHandler(this.textBoxAddress4_TextChanged);
			// 
			// textBoxAddress3
			// 
			this.textBoxAddress3.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxAddress3.Location = new System.Drawing.Point(120, 92);
			this.textBoxAddress3.Name = "textBoxAddress3";
			this.textBoxAddress3.Size = new System.Drawing.Size(383, 21);
			this.textBoxAddress3.TabIndex = 4;
			this.textBoxAddress3.TextChanged += new System.EventHandler(this.textBoxAddress3_TextChanged);
			// 
			// textBoxAddress2
			// 
			this.textBoxAddress2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxAddress2.Location = new System.Drawing.Point(120, 65);
			this.textBoxAddress2.Name = "textBoxAddress2";
			this.textBoxAddress2.Size = new System.Drawing.Size(383, 21);
			this.textBoxAddress2.TabIndex = 3;
			this.textBoxAddress2.TextChanged += new System.EventHandler(this.textBoxAddress2_TextChanged);
			// 
			// textBoxAddress1
			// 
			this.textBoxAddress1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxAddress1.Location = new System.Drawing.Point(120, 38);
			this.textBoxAddress1.Name = "textBoxAddress1";
			this.textBoxAddress1.Size = new System.Drawing.Size(383, 21);
			this.textBoxAddress1.TabIndex = 2;
			this.textBoxAddress1.TextChanged += new System.EventHandler(this.textBoxAddress1_TextChanged);
			// 
			// massEditionLabelAddress
			// 
			this.massEditionLabelAddress.AutoSize = true;
			this.massEditionLabelAddress.Location = new System.Drawing.Point(6, 18);
			this.massEditionLabelAddress.Name = "massEditionLabelAddress";
			this.massEditionLabelAddress.Size = new System.Drawing.Size(50, 13);
			this.massEditionLabelAddress.TabIndex = 0;
			this.massEditionLabelAddress.Text = "Address:";
			this.massEditionLabelAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// massEditionLabelCountry
			// 
			this.massEditionLabelCountry.AutoSize = true;
			this.massEditionLabelCountry.Location = new System.Drawing.Point(6, 192);
			this.massEditionLabelCountry.Name = "massEditionLabelCountry";
			this.massEditionLabelCountry.Size = new System.Drawing.Size(50, 13);
			this.massEditionLabelCountry.TabIndex = 10;
			this.massEditionLabelCountry.Text = "Country:";
			this.massEditionLabelCountry.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// massEditionLabelTown
			// 
			this.massEditionLabelTown.AutoSize = true;
			this.massEditionLabelTown.Location = new System.Drawing.Point(201, 163);
			this.massEditionLabelTown.Name = "massEditionLabelTown";
			this.massEditionLabelTown.Size = new System.Drawing.Size(37, 13);
			this.massEditionLabelTown.TabIndex = 8;
			this.massEditionLabelTown.Text = "Town:";
			this.massEditionLabelTown.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// massEditionLabelZipCode
			// 
			this.massEditionLabelZipCode.AutoSize = true;
			this.massEditionLabelZipCode.Location = new System.Drawing.Point(6, 163);
			this.massEditionLabelZipCode.Name = "massEditionLabelZipCode";
			this.massEditionLabelZipCode.Size = new System.Drawing.Size(53, 13);
			this.massEditionLabelZipCode.TabIndex = 6;
			this.massEditionLabelZipCode.Text = "Zip Code:";
			this.massEditionLabelZipCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// groupBoxPhoto
			// 
			this.groupBoxPhoto.Controls.Add(this.panelPhoto);
			this.groupBoxPhoto.Controls.Add(this.buttonCapture);
			this.groupBoxPhoto.Location = new System.Drawing.Point(395, 3);
			this.groupBoxPhoto.Name = "groupBoxPhoto";
			this.tableLayoutPanelFeatures.SetRowSpan(this.groupBoxPhoto, 2);
			this.groupBoxPhoto.Size = new System.Drawing.Size(117, 189);
			this.groupBoxPhoto.TabIndex = 3;
			this.groupBoxPhoto.TabStop = false;
			this.groupBoxPhoto.Text = "Photo";
			// 
			// panelPhoto
			// 
			this.panelPhoto.AllowDrop = true;
			this.panelPhoto.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
			this.panelPhoto.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.panelPhoto.Location = new System.Drawing.Point(6, 17);
			this.panelPhoto.Name = "panelPhoto";
			this.panelPhoto.Size = new System.Drawing.Size(104, 124);
			this.panelPhoto.TabIndex = 0;
			this.panelPhoto.DragDrop += new System.Windows.Forms.DragEventHandler(this.panelPhoto_DragDrop);
			this.panelPhoto.DragEnter += new System.Windows.Forms.DragEventHandler(this.panelPhoto_DragEnter);
			// 
			// buttonCapture
			// 
			this.buttonCapture.Image = ((System.Drawing.Image)(resources.GetObject("buttonCapture.Image")));
			this.buttonCapture.Location = new System.Drawing.Point(70, 147);
			this.buttonCapture.Name = "buttonCapture";
			this.buttonCapture.Size = new System.Drawing.Size(40, 40);
			this.buttonCapture.TabIndex = 1;
			this.buttonCapture.UseVisualStyleBackColor = true;
			this.buttonCapture.Click += new System.EventHandler(this.buttonCapture_Click);
			// 
			// groupBoxGeneralInformation
			// 
			this.groupBoxGeneralInformation.Controls.Add(this.textBoxComment);
			this.groupBoxGeneralInformation.Controls.Add(this.massEditionLabelComment);
			this.groupBoxGeneralInformation.Controls.Add(this.textBoxExternalRef);
			this.groupBoxGeneralInformation.Controls.Add(this.massEditionLabelExternalRef);
			this.groupBoxGeneralInformation.Controls.Add(this.textBoxInternalRef);
			this.groupBoxGeneralInformation.Controls.Add(this.massEditionLabelInternalRef);
			this.groupBoxGeneralInformation.Controls.Add(this.oneToOneRelationB2BCustomer);
			this.groupBoxGeneralInformation.Controls.Add(this.massEditionLabelB2BCustomer);
			this.groupBoxGeneralInformation.Controls.Add(this.oneToOneRelationB2CCustomerType);
			this.groupBoxGeneralInformation.Controls.Add(this.massEditionLabelB2CType);
			this.groupBoxGeneralInformation.Dock = System.Windows.Forms.DockStyle.Fill;
			this.groupBoxGeneralInformation.Location = new System.Drawing.Point(518, 3);
			this.groupBoxGeneralInformation.Name = "groupBoxGeneralInformation";
			this.groupBoxGeneralInformation.Size = new System.Drawing.Size(386, 181);
			this.groupBoxGeneralInformation.TabIndex = 4;
			this.groupBoxGeneralInformation.TabStop = false;
			this.groupBoxGeneralInformation.Text = "General Information";
			// 
			// textBoxComment
			// 
			this.textBoxComment.AcceptsReturn = true;
			this.textBoxComment.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxComment.Location = new System.Drawing.Point(125, 142);
			this.textBoxComment.MaxLength = 64;
			this.textBoxComment.Multiline = true;
			this.textBoxComment.Name = "textBoxComment";
			this.textBoxComment.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
			this.textBoxComment.Size = new System.Drawing.Size(255, 33);
			this.textBoxComment.TabIndex = 12;
			this.textBoxComment.TextChanged += new System.EventHandler(this.textBoxComment_TextChanged);
			// 
			// massEditionLabelComment
			// 
			this.massEditionLabelComment.AutoSize = true;
			this.massEditionLabelComment.Location = new System.Drawing.Point(6, 145);
			this.massEditionLabelComment.Name = "massEditionLabelComment";
			this.massEditionLabelComment.Size = new System.Drawing.Size(56, 13);
			this.massEditionLabelComment.TabIndex = 11;
			this.massEditionLabelComment.Text = "Comment:";
			this.massEditionLabelComment.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// textBoxExternalRef
			// 
			this.textBoxExternalRef.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxExternalRef.Enabled = false;
			this.textBoxExternalRef.Location = new System.Drawing.Point(125, 79);
			this.textBoxExternalRef.Name = "textBoxExternalRef";
			this.textBoxExternalRef.Size = new System.Drawing.Size(255, 21);
			this.textBoxExternalRef.TabIndex = 5;
			// 
			// massEditionLabelExternalRef
			// 
			this.massEditionLabelExternalRef.AutoSize = true;
			this.massEditionLabelExternalRef.Location = new System.Drawing.Point(6, 82);
			this.massEditionLabelExternalRef.Name = "massEditionLabelExternalRef";
			this.massEditionLabelExternalRef.Size = new System.Drawing.Size(104, 13);
			this.massEditionLabelExternalRef.TabIndex = 4;
			this.massEditionLabelExternalRef.Text = "External Reference:";
			this.massEditionLabelExternalRef.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// textBoxInternalRef
			// 
			this.textBoxInternalRef.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxInternalRef.Enabled = false;
			this.textBoxInternalRef.Location = new System.Drawing.Point(125, 48);
			this.textBoxInternalRef.Name = "textBoxInternalRef";
			this.textBoxInternalRef.Size = new System.Drawing.Size(255, 21);
			this.textBoxInternalRef.TabIndex = 3;
			// 
			// massEditionLabelInternalRef
			// 
			this.massEditionLabelInternalRef.AutoSize = true;
			this.massEditionLabelInternalRef.Location = new System.Drawing.Point(6, 52);
			this.massEditionLabelInternalRef.Name = "massEditionLabelInternalRef";
			this.massEditionLabelInternalRef.Size = new System.Drawing.Size(102, 13);
			this.massEditionLabelInternalRef.TabIndex = 2;
			this.massEditionLabelInternalRef.Text = "Internal Reference:";
			this.massEditionLabelInternalRef.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// oneToOneRelationB2BCustomer
			// 
			this.oneToOneRelationB2BCustomer.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.oneToOneRelationB2BCustomer.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationB2BCustomer.ButtonBrowseImage")));
			this.oneToOneRelationB2BCustomer.ButtonBrowseVisible = false;
			this.oneToOneRelationB2BCustomer.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationB2BCustomer.ButtonEditImage")));
			this.oneToOneRelationB2BCustomer.ButtonEditVisible = false;
			this.oneToOneRelationB2BCustomer.Font = new System.Drawing.Font("Tahoma", 8.25F);
			this.oneToOneRelationB2BCustomer.Location = new System.Drawing.Point(125, 109);
			this.oneToOneRelationB2BCustomer.Name = "oneToOneRelationB2BCustomer";
			this.oneToOneRelationB2BCustomer.SelectedObject = null;
			this.oneToOneRelationB2BCustomer.Size = new System.Drawing.Size(255, 21);
			this.oneToOneRelationB2BCustomer.TabIndex = 7;
			this.oneToOneRelationB2BCustomer.WithNullObject = false;
			this.oneToOneRelationB2BCustomer.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationB2BCustomer_SelectedObjectChanged);
			// 
			// massEditionLabelB2BCustomer
			// 
			this.massEditionLabelB2BCustomer.AutoSize = true;
			this.massEditionLabelB2BCustomer.Location = new System.Drawing.Point(6, 113);
			this.massEditionLabelB2BCustomer.Name = "massEditionLabelB2BCustomer";
			this.massEditionLabelB2BCustomer.Size = new System.Drawing.Size(78, 13);
			this.massEditionLabelB2BCustomer.TabIndex = 6;
			this.massEditionLabelB2BCustomer.Text = "B2B Customer:";
			this.massEditionLabelB2BCustomer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// oneToOneRelationB2CCustomerType
			// 
			this.oneToOneRelationB2CCustomerType.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.oneToOneRelationB2CCustomerType.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationB2CCustomerType.ButtonBrowseImage")));
			this.oneToOneRelationB2CCustomerType.ButtonBrowseVisible = false;
			this.oneToOneRelationB2CCustomerType.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationB2CCustomerType.ButtonEditImage")));
			this.oneToOneRelationB2CCustomerType.ButtonEditVisible = false;
			this.oneToOneRelationB2CCustomerType.Font = new System.Drawing.Font("Tahoma", 8.25F);
			this.oneToOneRelationB2CCustomerType.Location = new System.Drawing.Point(125, 17);
			this.oneToOneRelationB2CCustomerType.Name = "oneToOneRelationB2CCustomerType";
			this.oneToOneRelationB2CCustomerType.SelectedObject = null;
			this.oneToOneRelationB2CCustomerType.Size = new System.Drawing.Size(255, 21);
			this.oneToOneRelationB2CCustomerType.TabIndex = 1;
			this.oneToOneRelationB2CCustomerType.WithNullObject = false;
			this.oneToOneRelationB2CCustomerType.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationB2CCustomerType_SelectedObjectChanged);
			// 
			// massEditionLabelB2CType
			// 
			this.massEditionLabelB2CType.AutoSize = true;
			this.massEditionLabelB2CType.Location = new System.Drawing.Point(6, 21);
			this.massEditionLabelB2CType.Name = "massEditionLabelB2CType";
			this.massEditionLabelB2CType.Size = new System.Drawing.Size(57, 13);
			this.massEditionLabelB2CType.TabIndex = 0;
			this.massEditionLabelB2CType.Text = "B2C Type:";
			this.massEditionLabelB2CType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// tabPageGenericFeatures
			// 
			this.tabPageGenericFeatures.BackColor = System.Drawing.SystemColors.Control;
			this.tabPageGenericFeatures.Controls.Add(this.panelFeatures);
			this.tabPageGenericFeatures.Location = new System.Drawing.Point(4, 32);
			this.tabPageGenericFeatures.Name = "tabPageGenericFeatures";
			this.tabPageGenericFeatures.Size = new System.Drawing.Size(907, 462);
			this.tabPageGenericFeatures.TabIndex = 9;
			this.tabPageGenericFeatures.Text = "Generic Features";
			// 
			// panelFeatures
			// 
			this.panelFeatures.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelFeatures.Location = new System.Drawing.Point(0, 0);
			this.panelFeatures.Name = "panelFeatures";
			this.panelFeatures.Size = new System.Drawing.Size(907, 462);
			this.panelFeatures.TabIndex = 1;
			// 
			// tabPageFamily
			// 
			this.tabPageFamily.BackColor = System.Drawing.Color.Transparent;
			this.tabPageFamily.Controls.Add(this.tableLayoutPanelFamily);
			this.tabPageFamily.Location = new System.Drawing.Point(4, 32);
			this.tabPageFamily.Name = "tabPageFamily";
			this.tabPageFamily.Size = new System.Drawing.Size(907, 462);
			this.tabPageFamily.TabIndex = 6;
			this.tabPageFamily.Text = "Family";
			this.tabPageFamily.UseVisualStyleBackColor = true;
			// 
			// tableLayoutPanelFamily
			// 
			this.tableLayoutPanelFamily.BackColor = System.Drawing.SystemColors.Control;
			this.tableLayoutPanelFamily.ColumnCount = 3;
			this.tableLayoutPanelFamily.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100F));
			this.tableLayoutPanelFamily.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300F));
			this.tableLayoutPanelFamily.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelFamily.Controls.Add(this.oneToOneRelationFiliationBond, 1, 2);
			this.tableLayoutPanelFamily.Controls.Add(this.oneToOneRelationFamily, 1, 0);
			this.tableLayoutPanelFamily.Controls.Add(this.checkBoxFamilyHead, 1, 1);
			this.tableLayoutPanelFamily.Controls.Add(this.controlReportViewerFamily, 0, 3);
			this.tableLayoutPanelFamily.Controls.Add(this.massEditionLabelFiliationBond, 0, 2);
			this.tableLayoutPanelFamily.Controls.Add(this.massEditionLabelStatus, 0, 1);
			this.tableLayoutPanelFamily.Controls.Add(this.massEditionLabelFamily, 0, 0);
			this.tableLayoutPanelFamily.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelFamily.Location = new System.Drawing.Point(0, 0);
			this.tableLayoutPanelFamily.Name = "tableLayoutPanelFamily";
			this.tableLayoutPanelFamily.RowCount = 4;
			this.tableLayoutPanelFamily.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
			this.tableLayoutPanelFamily.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
			this.tableLayoutPanelFamily.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27F));
			this.tableLayoutPanelFamily.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelFamily.Size = new System.Drawing.Size(907, 462);
			this.tableLayoutPanelFamily.TabIndex = 7;
			// 
			// oneToOneRelationFiliationBond
			// 
			this.oneToOneRelationFiliationBond.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.oneToOneRelationFiliationBond.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationFiliationBond.ButtonBrowseImage")));
			this.oneToOneRelationFiliationBond.ButtonBrowseVisible = false;
			this.oneToOneRelationFiliationBond.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationFiliationBond.ButtonEditImage")));
			this.oneToOneRelationFiliationBond.ButtonEditVisible = false;
			this.oneToOneRelationFiliationBond.Font = new System.Drawing.Font("Tahoma", 8.25F);
			this.oneToOneRelationFiliationBond.Location = new System.Drawing.Point(103, 57);
			this.oneToOneRelationFiliationBond.Name = "oneToOneRelationFiliationBond";
			this.oneToOneRelationFiliationBond.SelectedObject = null;
			this.oneToOneRelationFiliationBond.Size = new System.Drawing.Size(294, 21);
			this.oneToOneRelationFiliationBond.TabIndex = 5;
			this.oneToOneRelationFiliationBond.WithNullObject = false;
			this.oneToOneRelationFiliationBond.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationFiliationBond_SelectedObjectChanged);
			// 
			// oneToOneRelationFamily
			// 
			this.oneToOneRelationFamily.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
			this.oneToOneRelationFamily.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationFamily.ButtonBrowseImage")));
			this.oneToOneRelationFamily.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationFamily.ButtonEditImage")));
			this.oneToOneRelationFamily.ButtonEditVisible = false;
			this.oneToOneRelationFamily.Font = new System.Drawing.Font("Tahoma", 8.25F);
			this.oneToOneRelationFamily.Location = new System.Drawing.Point(103, 3);
			this.oneToOneRelationFamily.Name = "oneToOneRelationFamily";
			this.oneToOneRelationFamily.SelectedObject = null;
			this.oneToOneRelationFamily.Size = new System.Drawing.Size(294, 21);
			this.oneToOneRelationFamily.TabIndex = 1;
			this.oneToOneRelationFamily.WithNullObject = false;
			this.oneToOneRelationFamily.BrowseButtonClicked += new System.EventHandler(this.oneToOneRelationFamily_BrowseButtonClicked);
			this.oneToOneRelationFamily.EditButtonClicked += new System.EventHandler(this.oneToOneRelationFamily_EditButtonClicked);
			this.oneToOneRelationFamily.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationFamily_SelectedObjectChanged);
			// 
			// checkBoxFamilyHead
			// 
			this.checkBoxFamilyHead.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Left));
			this.checkBoxFamilyHead.AutoSize = true;
			this.checkBoxFamilyHead.Checked = true;
			this.checkBoxFamilyHead.CheckState = System.Windows.Forms.CheckState.Checked;
			this.checkBoxFamilyHead.Location = new System.Drawing.Point(103, 32);
			this.checkBoxFamilyHead.Name = "checkBoxFamilyHead";
			this.checkBoxFamilyHead.Size = new System.Drawing.Size(95, 17);
			this.checkBoxFamilyHead.TabIndex = 3;
			this.checkBoxFamilyHead.Text = "Head of family";
			this.checkBoxFamilyHead.UseVisualStyleBackColor = true;
			this.checkBoxFamilyHead.CheckedChanged += new System.EventHandler(this.checkBoxFamilyHead_CheckedChanged);
			// 
			// controlReportViewerFamily
			// 
			this.controlReportViewerFamily.BackColor = System.Drawing.SystemColors.Control;
			this.tableLayoutPanelFamily.SetColumnSpan(this.controlReportViewerFamily, 3);
			this.controlReportViewerFamily.Cursor = System.Windows.Forms.Cursors.Default;
			this.controlReportViewerFamily.Dock = System.Windows.Forms.DockStyle.Fill;
			this.controlReportViewerFamily.Location = new System.Drawing.Point(3, 84);
			this.controlReportViewerFamily.Name = "controlReportViewerFamily";
			this.controlReportViewerFamily.ReportDocument = null;
			this.controlReportViewerFamily.Size = new System.Drawing.Size(901, 375);
			this.controlReportViewerFamily.TabIndex = 6;
			// 
			// massEditionLabelFiliationBond
			// 
			this.massEditionLabelFiliationBond.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Left));
			this.massEditionLabelFiliationBond.AutoSize = true;
			this.massEditionLabelFiliationBond.Location = new System.Drawing.Point(3, 61);
			this.massEditionLabelFiliationBond.Name = "massEditionLabelFiliationBond";
			this.massEditionLabelFiliationBond.Size = new System.Drawing.Size(74, 13);
			this.massEditionLabelFiliationBond.TabIndex = 4;
			this.massEditionLabelFiliationBond.Text = "Filiation Bond:";
			this.massEditionLabelFiliationBond.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// massEditionLabelStatus
			// 
			this.massEditionLabelStatus.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Left));
			this.massEditionLabelStatus.AutoSize = true;
			this.massEditionLabelStatus.Location = new System.Drawing.Point(3, 34);
			this.massEditionLabelStatus.Name = "massEditionLabelStatus";
			this.massEditionLabelStatus.Size = new System.Drawing.Size(42, 13);
			this.massEditionLabelStatus.TabIndex = 2;
			this.massEditionLabelStatus.Text = "Status:";
			this.massEditionLabelStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// massEditionLabelFamily
			// 
			this.massEditionLabelFamily.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Left));
			this.massEditionLabelFamily.AutoSize = true;
			this.massEditionLabelFamily.Location = new System.Drawing.Point(3, 7);
			this.massEditionLabelFamily.Name = "massEditionLabelFamily";
			this.massEditionLabelFamily.Size = new System.Drawing.Size(41, 13);
			this.massEditionLabelFamily.TabIndex = 0;
			this.massEditionLabelFamily.Text = "Family:";
			this.massEditionLabelFamily.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// tabPageGroups
			// 
			this.tabPageGroups.BackColor = System.Drawing.SystemColors.Control;
			this.tabPageGroups.Controls.Add(this.tableLayoutPanelGroup);
			this.tabPageGroups.Location = new System.Drawing.Point(4, 32);
			this.tabPageGroups.Name = "tabPageGroups";
			this.tabPageGroups.Size = new System.Drawing.Size(907, 462);
			this.tabPageGroups.TabIndex = 8;
			this.tabPageGroups.Text = "Group";
			// 
			// tableLayoutPanelGroup
			// 
			this.tableLayoutPanelGroup.ColumnCount = 1;
			this.tableLayoutPanelGroup.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
			this.tableLayoutPanelGroup.Controls.Add(this.panelGroupChildren, 0, 1);
			this.tableLayoutPanelGroup.Controls.Add(this.panelGroupParents, 0, 0);
			this.tableLayoutPanelGroup.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tableLayoutPanelGroup.Location = new System.Drawing.Point(0, 0);
			this.tableLayoutPanelGroup.Name = "tableLayoutPanelGroup";
			this.tableLayoutPanelGroup.RowCount = 2;
			this.tableLayoutPanelGroup.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
			this.tableLayoutPanelGroup.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
			this.tableLayoutPanelGroup.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
			this.tableLayoutPanelGroup.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
			this.tableLayoutPanelGroup.Size = new System.Drawing.Size(907, 462);
			this.tableLayoutPanelGroup.TabIndex = 0;
			// 
			// panelGroupChildren
			// 
			this.panelGroupChildren.Controls.Add(this.oneToNRelationB2CCustomerLinksChildren);
			this.panelGroupChildren.Controls.Add(this.labelGroupChildren);
			this.panelGroupChildren.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelGroupChildren.Location = new System.Drawing.Point(3, 234);
			this.panelGroupChildren.Name = "panelGroupChildren";
			this.panelGroupChildren.Size = new System.Drawing.Size(901, 225);
			this.panelGroupChildren.TabIndex = 1;
			// 
			// labelGroupChildren
			// 
			this.labelGroupChildren.AutoSize = true;
			this.labelGroupChildren.Location = new System.Drawing.Point(7, 12);
			this.labelGroupChildren.Name = "labelGroupChildren";
			this.labelGroupChildren.Size = new System.Drawing.Size(50, 13);
			this.labelGroupChildren.TabIndex = 0;
			this.labelGroupChildren.Text = "Children:";
			// 
			// panelGroupParents
			// 
			this.panelGroupParents.Controls.Add(this.oneToNRelationB2CCustomerLinksParents);
			this.panelGroupParents.Controls.Add(this.labelGroupParents);
			this.panelGroupParents.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelGroupParents.Location = new System.Drawing.Point(3, 3);
			this.panelGroupParents.Name = "panelGroupParents";
			this.panelGroupParents.Size = new System.Drawing.Size(901, 225);
			this.panelGroupParents.TabIndex = 0;
			// 
			// labelGroupParents
			// 
			this.labelGroupParents.AutoSize = true;
			this.labelGroupParents.Location = new System.Drawing.Point(7, 12);
			this.labelGroupParents.Name = "labelGroupParents";
			this.labelGroupParents.Size = new System.Drawing.Size(48, 13);
			this.labelGroupParents.TabIndex = 0;
			this.labelGroupParents.Text = "Parents:";
			// 
			// tabPageCards
			// 
			this.tabPageCards.BackColor = System.Drawing.SystemColors.Control;
			this.tabPageCards.Controls.Add(this.cmdSelect);
			this.tabPageCards.Controls.Add(this.radioButtonSeveralCards);
			this.tabPageCards.Controls.Add(this.radioButtonOneCard);
			this.tabPageCards.Controls.Add(this.oneToNRelationCards);
			this.tabPageCards.Location = new System.Drawing.Point(4, 32);
			this.tabPageCards.Name = "tabPageCards";
			this.tabPageCards.Size = new System.Drawing.Size(907, 462);
			this.tabPageCards.TabIndex = 4;
			this.tabPageCards.Text = "Cards";
			// 
			// cmdSelect
			// 
			this.cmdSelect.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdSelect.Location = new System.Drawing.Point(803, 9);
			this.cmdSelect.Name = "cmdSelect";
			this.cmdSelect.Size = new System.Drawing.Size(75, 23);
			this.cmdSelect.TabIndex = 3;
			this.cmdSelect.Text = "Use Card";
			this.cmdSelect.UseVisualStyleBackColor = true;
			this.cmdSelect.Click += new System.EventHandler(this.cmdSelect_Click);
			// 
			// radioButtonSeveralCards
			// 
			this.radioButtonSeveralCards.AutoSize = true;
			this.radioButtonSeveralCards.Location = new System.Drawing.Point(136, 12);
			this.radioButtonSeveralCards.Name = "radioButtonSeveralCards";
			this.radioButtonSeveralCards.Size = new System.Drawing.Size(89, 17);
			this.radioButtonSeveralCards.TabIndex = 1;
			this.radioButtonSeveralCards.Text = "several cards";
			this.radioButtonSeveralCards.UseVisualStyleBackColor = true;
			this.radioButtonSeveralCards.CheckedChanged += new System.EventHandler(this.radioButtonSeveralCards_CheckedChanged);
			// 
			// radioButtonOneCard
			// 
			this.radioButtonOneCard.AutoSize = true;
			this.radioButtonOneCard.Checked = true;
			this.radioButtonOneCard.Location = new System.Drawing.Point(7, 12);
			this.radioButtonOneCard.Name = "radioButtonOneCard";
			this.radioButtonOneCard.Size = new System.Drawing.Size(67, 17);
			this.radioButtonOneCard.TabIndex = 0;
			this.radioButtonOneCard.TabStop = true;
			this.radioButtonOneCard.Text = "one card";
			this.radioButtonOneCard.UseVisualStyleBackColor = true;
			this.radioButtonOneCard.CheckedChanged += new System.EventHandler(this.radioButtonOneCard_CheckedChanged);
			// 
			// tabPageSaleHistory
			// 
			this.tabPageSaleHistory.BackColor = System.Drawing.SystemColors.Control;
			this.tabPageSaleHistory.Controls.Add(this.controlReportViewerSaleHistory);
			this.tabPageSaleHistory.Location = new System.Drawing.Point(4, 32);
			this.tabPageSaleHistory.Name = "tabPageSaleHistory";
			this.tabPageSaleHistory.Size = new System.Drawing.Size(907, 462);
			this.tabPageSaleHistory.TabIndex = 2;
			this.tabPageSaleHistory.Text = "Sale History";
			// 
			// controlReportViewerSaleHistory
			// 
			this.controlReportViewerSaleHistory.Cursor = System.Windows.Forms.Cursors.Default;
			this.controlReportViewerSaleHistory.Dock = System.Windows.Forms.DockStyle.Fill;
			this.controlReportViewerSaleHistory.Location = new System.Drawing.Point(0, 0);
			this.controlReportViewerSaleHistory.Name = "controlReportViewerSaleHistory";
			this.controlReportViewerSaleHistory.ReportDocument = null;
			this.controlReportViewerSaleHistory.Size = new System.Drawing.Size(907, 462);
			this.controlReportViewerSaleHistory.TabIndex = 1;
			// 
			// tabPageRideHistory
			// 
			this.tabPageRideHistory.BackColor = System.Drawing.SystemColors.Control;
			this.tabPageRideHistory.Controls.Add(this.controlReportViewerRideHistory);
			this.tabPageRideHistory.Location = new System.Drawing.Point(4, 32);
			this.tabPageRideHistory.Name = "tabPageRideHistory";
			this.tabPageRideHistory.Size = new System.Drawing.Size(907, 462);
			this.tabPageRideHistory.TabIndex = 3;
			this.tabPageRideHistory.Text = "Ride History";
			// 
			// controlReportViewerRideHistory
			// 
			this.controlReportViewerRideHistory.Cursor = System.Windows.Forms.Cursors.Default;
			this.controlReportViewerRideHistory.Dock = System.Windows.Forms.DockStyle.Fill;
			this.controlReportViewerRideHistory.Location = new System.Drawing.Point(0, 0);
			this.controlReportViewerRideHistory.Name = "controlReportViewerRideHistory";
			this.controlReportViewerRideHistory.ReportDocument = null;
			this.controlReportViewerRideHistory.Size = new System.Drawing.Size(907, 462);
			this.controlReportViewerRideHistory.TabIndex = 0;
			// 
			// tabPageOrderHistory
			// 
			this.tabPageOrderHistory.BackColor = System.Drawing.SystemColors.Control;
			this.tabPageOrderHistory.Controls.Add(this.controlReportViewerOrderHistory);
			this.tabPageOrderHistory.Location = new System.Drawing.Point(4, 32);
			this.tabPageOrderHistory.Name = "tabPageOrderHistory";
			this.tabPageOrderHistory.Size = new System.Drawing.Size(907, 462);
			this.tabPageOrderHistory.TabIndex = 5;
			this.tabPageOrderHistory.Text = "Order History";
			// 
			// controlReportViewerOrderHistory
			// 
			this.controlReportViewerOrderHistory.Cursor = System.Windows.Forms.Cursors.Default;
			this.controlReportViewerOrderHistory.Dock = System.Windows.Forms.DockStyle.Fill;
			this.controlReportViewerOrderHistory.Location = new System.Drawing.Point(0, 0);
			this.controlReportViewerOrderHistory.Name = "controlReportViewerOrderHistory";
			this.controlReportViewerOrderHistory.ReportDocument = null;
			this.controlReportViewerOrderHistory.Size = new System.Drawing.Size(907, 462);
			this.controlReportViewerOrderHistory.TabIndex = 0;
			// 
			// tabPageMilesHistory
			// 
			this.tabPageMilesHistory.BackColor = System.Drawing.SystemColors.Control;
			this.tabPageMilesHistory.Controls.Add(this.controlReportViewerMilesHistory);
			this.tabPageMilesHistory.Location = new System.Drawing.Point(4, 32);
			this.tabPageMilesHistory.Name = "tabPageMilesHistory";
			this.tabPageMilesHistory.Size = new System.Drawing.Size(907, 462);
			this.tabPageMilesHistory.TabIndex = 7;
			this.tabPageMilesHistory.Text = "Miles History";
			// 
			// controlReportViewerMilesHistory
			// 
			this.controlReportViewerMilesHistory.Cursor = System.Windows.Forms.Cursors.Default;
			this.controlReportViewerMilesHistory.Dock = System.Windows.Forms.DockStyle.Fill;
			this.controlReportViewerMilesHistory.Location = new System.Drawing.Point(0, 0);
			this.controlReportViewerMilesHistory.Name = "controlReportViewerMilesHistory";
			this.controlReportViewerMilesHistory.ReportDocument = null;
			this.controlReportViewerMilesHistory.Size = new System.Drawing.Size(907, 462);
			this.controlReportViewerMilesHistory.TabIndex = 1;
			// 
			// oneToNRelationB2CCustomerLinksChildren
			// 
			this.oneToNRelationB2CCustomerLinksChildren.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.oneToNRelationB2CCustomerLinksChildren.Customization = ((TorvoZo.Windows.Forms.OneToNRelationCustomization)(((TorvoZo.Windows.Forms.OneToNRelationCustomization.ButtonAddEnabled | TorvoZo.Windows.Forms.OneToNRelationCustomization.ButtonEditEnabled) 
            | (TorvoZo.Windows.Forms.OneToNRelationCustomization.ButtonDeleteEnabled | TorvoZo.Windows.Forms.OneToNRelationCustomization.None))));
			this.oneToNRelationB2CCustomerLinksChildren.Font = new System.Drawing.Font("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
			this.oneToNRelationB2CCustomerLinksChildren.Location = new System.Drawing.Point(0, 28);
			this.oneToNRelationB2CCustomerLinksChildren.Name = "oneToNRelationB2CCustomerLinksChildren";
			this.oneToNRelationB2CCustomerLinksChildren.SelectedObjects = new object[0];
			this.oneToNRelationB2CCustomerLinksChildren.Size = new System.Drawing.Size(904, 197);
			this.oneToNRelationB2CCustomerLinksChildren.TabIndex = 1;
			// 
			// oneToNRelationB2CCustomerLinksParents
			// 
			this.oneToNRelationB2CCustomerLinksParents.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.oneToNRelationB2CCustomerLinksParents.Customization = ((TorvoZo.Windows.Forms.OneToNRelationCustomization)(((TorvoZo.Windows.Forms.OneToNRelationCustomization.ButtonAddEnabled | TorvoZo.Windows.Forms.OneToNRelationCustomization.ButtonEditEnabled) 
            | (TorvoZo.Windows.Forms.OneToNRelationCustomization.ButtonDeleteEnabled | TorvoZo.Windows.Forms.OneToNRelationCustomization.None))));
			this.oneToNRelationB2CCustomerLinksParents.Font = new System.Drawing.Font("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
			this.oneToNRelationB2CCustomerLinksParents.Location = new System.Drawing.Point(0, 28);
			this.oneToNRelationB2CCustomerLinksParents.Name = "oneToNRelationB2CCustomerLinksParents";
			this.oneToNRelationB2CCustomerLinksParents.SelectedObjects = new object[0];
			this.oneToNRelationB2CCustomerLinksParents.Size = new System.Drawing.Size(904, 197);
			this.oneToNRelationB2CCustomerLinksParents.TabIndex = 1;
			// 
			// oneToNRelationCards
			// 
			this.oneToNRelationCards.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.oneToNRelationCards.Font = new System.Drawing.Font("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
			this.oneToNRelationCards.Location = new System.Drawing.Point(0, 35);
			this.oneToNRelationCards.Name = "oneToNRelationCards";
			this.oneToNRelationCards.SelectedObjects = new object[0];
			this.oneToNRelationCards.Size = new System.Drawing.Size(907, 427);
			this.oneToNRelationCards.TabIndex = 2;
			this.oneToNRelationCards.UseTouchScreenExtension = false;
			// 
			// PropertySheetB2CCustomer
			// 
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
			this.Name = "PropertySheetB2CCustomer";
			this.Size = new System.Drawing.Size(915, 532);
			this.Load += new System.EventHandler(this.PropertySheetB2CCustomer_Load);
			this.panelUserControl.ResumeLayout(false);
			this.tabControl.ResumeLayout(false);
			this.tabPageFeatures.ResumeLayout(false);
			this.tableLayoutPanelFeatures.ResumeLayout(false);
			this.groupBoxPersonalInformation.ResumeLayout(false);
			this.groupBoxPersonalInformation.PerformLayout();
			this.mandatoryPanelName.ResumeLayout(false);
			this.mandatoryPanelName.PerformLayout();
			this.groupBoxMailing.ResumeLayout(false);
			this.groupBoxMailing.PerformLayout();
			this.groupBoxContactInformation.ResumeLayout(false);
			this.groupBoxContactInformation.PerformLayout();
			this.tableLayoutPanelMail.ResumeLayout(false);
			this.tableLayoutPanelMail.PerformLayout();
			this.groupBoxAddress.ResumeLayout(false);
			this.groupBoxAddress.PerformLayout();
			this.groupBoxPhoto.ResumeLayout(false);
			this.groupBoxGeneralInformation.ResumeLayout(false);
			this.groupBoxGeneralInformation.PerformLayout();
			this.tabPageGenericFeatures.ResumeLayout(false);
			this.tabPageFamily.ResumeLayout(false);
			this.tableLayoutPanelFamily.ResumeLayout(false);
			this.tableLayoutPanelFamily.PerformLayout();
			this.tabPageGroups.ResumeLayout(false);
			this.tableLayoutPanelGroup.ResumeLayout(false);
			this.panelGroupChildren.ResumeLayout(false);
			this.panelGroupChildren.PerformLayout();
			this.panelGroupParents.ResumeLayout(false);
			this.panelGroupParents.PerformLayout();
			this.tabPageCards.ResumeLayout(false);
			this.tabPageCards.PerformLayout();
			this.tabPageSaleHistory.ResumeLayout(false);
			this.tabPageRideHistory.ResumeLayout(false);
			this.tabPageOrderHistory.ResumeLayout(false);
			this.tabPageMilesHistory.ResumeLayout(false);
			this.ResumeLayout(false);

		}
	}

}

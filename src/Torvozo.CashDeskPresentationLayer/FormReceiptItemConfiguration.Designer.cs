namespace Torvozo.CashDeskPresentationLayer {
    using System.Windows.Forms;
    using Torvozo.Internationalization;
    using TorvoZo.Windows.Forms;
    using System;
    
    
    internal partial class FormReceiptItemConfiguration : SecondaryWindowForm{
        
        private System.ComponentModel.IContainer components;
        
        private System.Windows.Forms.Label labelTemplate;
        
        private System.Windows.Forms.Label labelNumberOfCopies;
        
        private System.Windows.Forms.Label labelPrinter;
        
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOnePrinter;
        
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneTemplate;
        
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneAddresseeCaptureMode;
        
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneContext;
        
        private System.Windows.Forms.Label labelContext;
        
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneCommentCaptureMode;
        
        private System.Windows.Forms.Label labelCommentCaptureMode;
        
        private System.Windows.Forms.Label labelAddresseeCaptureMode;
        
        private System.Windows.Forms.CheckBox chkShowPreview;
        
        private TorvoZo.Windows.Forms.NumericBox numBoxNumberOfCopies;
        
        public FormReceiptItemConfiguration() : 
                this(null, null, null) {
        }
        
        public FormReceiptItemConfiguration(IReceiptConfigurationWindowManager receiptConfigurationWindowManager, 
                ReceiptItemConfiguration config, OneToOneRelationStruct[] availableContexts) {
            this.InitializeComponent();
            this._configToUpdate = config;
            this._localConfig = new ReceiptItemConfiguration(config);
            if ((receiptConfigurationWindowManager != null)) {
                this.oneToOneContext.FillValuesList(availableContexts);
                this.oneToOneContext.SelectedObject = config.Context;
                this.oneToOneTemplate.FillValuesList(receiptConfigurationWindowManager.AvailableTemplates);
                this.oneToOneTemplate.SelectedObject = config.Template;
                this.oneToOnePrinter.FillValuesList(receiptConfigurationWindowManager.AvailablePrinters);
                this.oneToOnePrinter.SelectedObject = config.Printer;
                this.oneToOneAddresseeCaptureMode.FillValuesList(receiptConfigurationWindowManager.AvailableAddresseeCaptureModes);
                this.oneToOneAddresseeCaptureMode.SelectedObject = config.AddresseeCaptureMode;
                this.oneToOneCommentCaptureMode.FillValuesList(receiptConfigurationWindowManager.AvailableCommentCaptureModes);
                this.oneToOneCommentCaptureMode.SelectedObject = config.CommentCaptureMode;
                this.numBoxNumberOfCopies.Value = config.NumberOfCopies;
                this.chkShowPreview.Checked = config.ShowPreview;
                this.Manager.DefinitionImage = receiptConfigurationWindowManager.DefinitionImage;
                this.Manager.DefinitionText = receiptConfigurationWindowManager.DefinitionText;
                this.Manager.TitleIcon = receiptConfigurationWindowManager.TitleIcon;
                this.Manager.TitleText = receiptConfigurationWindowManager.TitleText;
                this.Manager.UseTouchScreenExtension = receiptConfigurationWindowManager.UseTouchScreenExtension;
                if (receiptConfigurationWindowManager.UseTouchScreenExtension) {
                    TouchScreenExtension.Add(this.oneToOneContext);
                    TouchScreenExtension.Add(this.oneToOneTemplate);
                    TouchScreenExtension.Add(this.oneToOnePrinter);
                    TouchScreenExtension.Add(this.numBoxNumberOfCopies);
                    TouchScreenExtension.Add(this.oneToOneAddresseeCaptureMode);
                    TouchScreenExtension.Add(this.oneToOneCommentCaptureMode);
                }
            }
            if (!DesignMode) {
                this.labelAddresseeCaptureMode.Text = (FindMessage(LocalizationEnum.AddresseeCaptureMode) + LocalizedText.Colon);
                this.labelContext.Text = (FindMessage(LocalizationEnum.Context) + LocalizedText.Colon);
                this.labelPrinter.Text = (FindMessage(LocalizationEnum.Printer) + LocalizedText.Colon);
                this.chkShowPreview.Text = FindMessage(LocalizationEnum.ShowPreview);
                this.labelCommentCaptureMode.Text = (FindMessage(LocalizationEnum.CommentCaptureMode) + LocalizedText.Colon);
                this.labelNumberOfCopies.Text = (FindMessage(LocalizationEnum.NumberOfCopies) + LocalizedText.Colon);
                this.labelTemplate.Text = (FindMessage(LocalizationEnum.Template) + LocalizedText.Colon);
            }
        }
        
        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormReceiptItemConfiguration));
            this.labelTemplate = new System.Windows.Forms.Label();
            this.labelNumberOfCopies = new System.Windows.Forms.Label();
            this.labelPrinter = new System.Windows.Forms.Label();
            this.oneToOneTemplate = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.oneToOnePrinter = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.labelContext = new System.Windows.Forms.Label();
            this.oneToOneContext = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.oneToOneAddresseeCaptureMode = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.oneToOneCommentCaptureMode = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.labelAddresseeCaptureMode = new System.Windows.Forms.Label();
            this.labelCommentCaptureMode = new System.Windows.Forms.Label();
            this.chkShowPreview = new System.Windows.Forms.CheckBox();
            this.numBoxNumberOfCopies = new TorvoZo.Windows.Forms.NumericBox();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
            this.panelHeader.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.panelUserControl.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelGlossaryDefinition
            // 
            this.labelGlossaryDefinition.Location = new System.Drawing.Point(54, 270);
            this.labelGlossaryDefinition.Size = new System.Drawing.Size(223, 52);
            // 
            // pictureBoxObjectImage
            // 
            this.pictureBoxObjectImage.Location = new System.Drawing.Point(8, 277);
            // 
            // panelHeader
            // 
            this.panelHeader.Size = new System.Drawing.Size(455, 26);
            // 
            // panelMain
            // 
            this.panelMain.Size = new System.Drawing.Size(455, 266);
            // 
            // panelUserControl
            // 
            this.panelUserControl.Controls.Add(this.numBoxNumberOfCopies);
            this.panelUserControl.Controls.Add(this.chkShowPreview);
            this.panelUserControl.Controls.Add(this.oneToOneCommentCaptureMode);
            this.panelUserControl.Controls.Add(this.oneToOneAddresseeCaptureMode);
            this.panelUserControl.Controls.Add(this.oneToOneContext);
            this.panelUserControl.Controls.Add(this.labelContext);
            this.panelUserControl.Controls.Add(this.oneToOnePrinter);
            this.panelUserControl.Controls.Add(this.oneToOneTemplate);
            this.panelUserControl.Controls.Add(this.labelTemplate);
            this.panelUserControl.Controls.Add(this.labelCommentCaptureMode);
            this.panelUserControl.Controls.Add(this.labelAddresseeCaptureMode);
            this.panelUserControl.Controls.Add(this.labelNumberOfCopies);
            this.panelUserControl.Controls.Add(this.labelPrinter);
            this.panelUserControl.Size = new System.Drawing.Size(455, 240);
            // 
            // labelTemplate
            // 
            this.labelTemplate.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.labelTemplate.AutoSize = true;
            this.labelTemplate.Location = new System.Drawing.Point(12, 52);
            this.labelTemplate.Name = "labelTemplate";
            this.labelTemplate.Size = new System.Drawing.Size(61, 13);
            this.labelTemplate.TabIndex = 4;
            this.labelTemplate.Text = "§Template:";
            // 
            // labelNumberOfCopies
            // 
            this.labelNumberOfCopies.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.labelNumberOfCopies.AutoSize = true;
            this.labelNumberOfCopies.Location = new System.Drawing.Point(12, 114);
            this.labelNumberOfCopies.Name = "labelNumberOfCopies";
            this.labelNumberOfCopies.Size = new System.Drawing.Size(100, 13);
            this.labelNumberOfCopies.TabIndex = 8;
            this.labelNumberOfCopies.Text = "§Number of copies:";
            // 
            // labelPrinter
            // 
            this.labelPrinter.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.labelPrinter.AutoSize = true;
            this.labelPrinter.Location = new System.Drawing.Point(12, 84);
            this.labelPrinter.Name = "labelPrinter";
            this.labelPrinter.Size = new System.Drawing.Size(49, 13);
            this.labelPrinter.TabIndex = 6;
            this.labelPrinter.Text = "§Printer:";
            // 
            // oneToOneTemplate
            // 
            this.oneToOneTemplate.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOneTemplate.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneTemplate.ButtonBrowseImage")));
            this.oneToOneTemplate.ButtonBrowseVisible = false;
            this.oneToOneTemplate.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneTemplate.ButtonEditImage")));
            this.oneToOneTemplate.ButtonEditVisible = false;
            this.oneToOneTemplate.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOneTemplate.ImeMode = System.Windows.Forms.ImeMode.On;
            this.oneToOneTemplate.Location = new System.Drawing.Point(149, 48);
            this.oneToOneTemplate.Name = "oneToOneTemplate";
            this.oneToOneTemplate.SelectedObject = null;
            this.oneToOneTemplate.Size = new System.Drawing.Size(294, 21);
            this.oneToOneTemplate.TabIndex = 5;
            this.oneToOneTemplate.WithNullObject = false;
            this.oneToOneTemplate.SelectedObjectChanged += new System.EventHandler(this.oneToOneTemplate_SelectedObjectChanged);
            // 
            // oneToOnePrinter
            // 
            this.oneToOnePrinter.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOnePrinter.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOnePrinter.ButtonBrowseImage")));
            this.oneToOnePrinter.ButtonBrowseVisible = false;
            this.oneToOnePrinter.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOnePrinter.ButtonEditImage")));
            this.oneToOnePrinter.ButtonEditVisible = false;
            this.oneToOnePrinter.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOnePrinter.ImeMode = System.Windows.Forms.ImeMode.On;
            this.oneToOnePrinter.Location = new System.Drawing.Point(149, 80);
            this.oneToOnePrinter.Name = "oneToOnePrinter";
            this.oneToOnePrinter.SelectedObject = null;
            this.oneToOnePrinter.Size = new System.Drawing.Size(294, 21);
            this.oneToOnePrinter.TabIndex = 7;
            this.oneToOnePrinter.WithNullObject = false;
            this.oneToOnePrinter.SelectedObjectChanged += new System.EventHandler(this.oneToOnePrinter_SelectedObjectChanged);
            // 
            // labelContext
            // 
            this.labelContext.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.labelContext.AutoSize = true;
            this.labelContext.Location = new System.Drawing.Point(12, 17);
            this.labelContext.Name = "labelContext";
            this.labelContext.Size = new System.Drawing.Size(56, 13);
            this.labelContext.TabIndex = 0;
            this.labelContext.Text = "§Context:";
            // 
            // oneToOneContext
            // 
            this.oneToOneContext.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOneContext.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneContext.ButtonBrowseImage")));
            this.oneToOneContext.ButtonBrowseVisible = false;
            this.oneToOneContext.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneContext.ButtonEditImage")));
            this.oneToOneContext.ButtonEditVisible = false;
            this.oneToOneContext.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOneContext.ImeMode = System.Windows.Forms.ImeMode.On;
            this.oneToOneContext.Location = new System.Drawing.Point(149, 17);
            this.oneToOneContext.Name = "oneToOneContext";
            this.oneToOneContext.SelectedObject = null;
            this.oneToOneContext.Size = new System.Drawing.Size(294, 21);
            this.oneToOneContext.TabIndex = 1;
            this.oneToOneContext.WithNullObject = false;
            this.oneToOneContext.SelectedObjectChanged += new System.EventHandler(this.oneToOneContext_SelectedObjectChanged);
            // 
            // oneToOneAddresseeCaptureMode
            // 
            this.oneToOneAddresseeCaptureMode.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOneAddresseeCaptureMode.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneAddresseeCaptureMode.ButtonBrowseImage")));
            this.oneToOneAddresseeCaptureMode.ButtonBrowseVisible = false;
            this.oneToOneAddresseeCaptureMode.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneAddresseeCaptureMode.ButtonEditImage")));
            this.oneToOneAddresseeCaptureMode.ButtonEditVisible = false;
            this.oneToOneAddresseeCaptureMode.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOneAddresseeCaptureMode.ImeMode = System.Windows.Forms.ImeMode.On;
            this.oneToOneAddresseeCaptureMode.Location = new System.Drawing.Point(149, 167);
            this.oneToOneAddresseeCaptureMode.Name = "oneToOneAddresseeCaptureMode";
            this.oneToOneAddresseeCaptureMode.SelectedObject = null;
            this.oneToOneAddresseeCaptureMode.Size = new System.Drawing.Size(294, 21);
            this.oneToOneAddresseeCaptureMode.TabIndex = 12;
            this.oneToOneAddresseeCaptureMode.WithNullObject = false;
            this.oneToOneAddresseeCaptureMode.SelectedObjectChanged += new System.EventHandler(this.oneToOneAddresseeCaptureMode_SelectedObjectChanged);
            // 
            // oneToOneCommentCaptureMode
            // 
            this.oneToOneCommentCaptureMode.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOneCommentCaptureMode.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneCommentCaptureMode.ButtonBrowseImage")));
            this.oneToOneCommentCaptureMode.ButtonBrowseVisible = false;
            this.oneToOneCommentCaptureMode.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneCommentCaptureMode.ButtonEditImage")));
            this.oneToOneCommentCaptureMode.ButtonEditVisible = false;
            this.oneToOneCommentCaptureMode.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOneCommentCaptureMode.ImeMode = System.Windows.Forms.ImeMode.On;
            this.oneToOneCommentCaptureMode.Location = new System.Drawing.Point(149, 197);
            this.oneToOneCommentCaptureMode.Name = "oneToOneCommentCaptureMode";
            this.oneToOneCommentCaptureMode.SelectedObject = null;
            this.oneToOneCommentCaptureMode.Size = new System.Drawing.Size(294, 21);
            this.oneToOneCommentCaptureMode.TabIndex = 14;
            this.oneToOneCommentCaptureMode.WithNullObject = false;
            this.oneToOneCommentCaptureMode.SelectedObjectChanged += new System.EventHandler(this.oneToOneCommentCaptureMode_SelectedObjectChanged);
            // 
            // labelAddresseeCaptureMode
            // 
            this.labelAddresseeCaptureMode.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.labelAddresseeCaptureMode.AutoSize = true;
            this.labelAddresseeCaptureMode.Location = new System.Drawing.Point(12, 167);
            this.labelAddresseeCaptureMode.Name = "labelAddresseeCaptureMode";
            this.labelAddresseeCaptureMode.Size = new System.Drawing.Size(101, 13);
            this.labelAddresseeCaptureMode.TabIndex = 11;
            this.labelAddresseeCaptureMode.Text = "§AddresseCapture:";
            // 
            // labelCommentCaptureMode
            // 
            this.labelCommentCaptureMode.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.labelCommentCaptureMode.AutoSize = true;
            this.labelCommentCaptureMode.Location = new System.Drawing.Point(12, 199);
            this.labelCommentCaptureMode.Name = "labelCommentCaptureMode";
            this.labelCommentCaptureMode.Size = new System.Drawing.Size(102, 13);
            this.labelCommentCaptureMode.TabIndex = 13;
            this.labelCommentCaptureMode.Text = "§Comment capture:";
            // 
            // chkShowPreview
            // 
            this.chkShowPreview.AutoSize = true;
            this.chkShowPreview.Location = new System.Drawing.Point(239, 117);
            this.chkShowPreview.Name = "chkShowPreview";
            this.chkShowPreview.Size = new System.Drawing.Size(96, 17);
            this.chkShowPreview.TabIndex = 10;
            this.chkShowPreview.Text = "§ShowPreview";
            this.chkShowPreview.UseVisualStyleBackColor = true;
            this.chkShowPreview.CheckedChanged += new System.EventHandler(this.chkShowPreview_CheckedChanged);
            // 
            // numBoxNumberOfCopies
            // 
            this.numBoxNumberOfCopies.Location = new System.Drawing.Point(149, 113);
            this.numBoxNumberOfCopies.MaxLength = 2;
            this.numBoxNumberOfCopies.Name = "numBoxNumberOfCopies";
            this.numBoxNumberOfCopies.Size = new System.Drawing.Size(56, 21);
            this.numBoxNumberOfCopies.TabIndex = 9;
            this.numBoxNumberOfCopies.Text = "0";
            this.numBoxNumberOfCopies.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.numBoxNumberOfCopies.Value = 0;
            this.numBoxNumberOfCopies.ValueChanged += new System.EventHandler(this.numBoxNumberOfCopies_ValueChanged);
            // 
            // FormReceiptItemConfiguration
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(455, 326);
            this.Name = "FormReceiptItemConfiguration";
            this.Text = "FormReceiptItemConfiguration";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
            this.panelHeader.ResumeLayout(false);
            this.panelHeader.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.panelUserControl.ResumeLayout(false);
            this.panelUserControl.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
    }
}

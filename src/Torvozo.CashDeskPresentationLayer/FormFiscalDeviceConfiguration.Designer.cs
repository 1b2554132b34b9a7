namespace Torvozo.CashDeskPresentationLayer
{
    partial class FormFiscalDeviceConfiguration
    {
        private System.ComponentModel.IContainer components;

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormFiscalDeviceConfiguration));
            this.labelCommunicationChannel = new System.Windows.Forms.Label();
            this.textBoxCommunicationChannel = new System.Windows.Forms.TextBox();
            this.labelDeviceId = new System.Windows.Forms.Label();
            this.textBoxDeviceId = new System.Windows.Forms.TextBox();
            this.btnServiceDialog = new System.Windows.Forms.Button();
            this.panelCommunicationChannelTextbox = new TorvoZo.Windows.Forms.MandatoryPanel();
            this.mandatoryPanel1 = new TorvoZo.Windows.Forms.MandatoryPanel();
            this.panelCommunicationChannelCombobox = new TorvoZo.Windows.Forms.MandatoryPanel();
            this.oneToOneCommunicationChannel = new TorvoZo.Windows.Forms.OneToOneRelation();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
            this.panelHeader.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.panelUserControl.SuspendLayout();
            this.panelCommunicationChannelTextbox.SuspendLayout();
            this.mandatoryPanel1.SuspendLayout();
            this.panelCommunicationChannelCombobox.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelGlossaryDefinition
            // 
            this.labelGlossaryDefinition.Location = new System.Drawing.Point(54, 131);
            this.labelGlossaryDefinition.Size = new System.Drawing.Size(200, 52);
            // 
            // pictureBoxObjectImage
            // 
            this.pictureBoxObjectImage.Location = new System.Drawing.Point(8, 138);
            // 
            // panelHeader
            // 
            this.panelHeader.Size = new System.Drawing.Size(432, 26);
            // 
            // panelMain
            // 
            this.panelMain.Size = new System.Drawing.Size(432, 127);
            // 
            // panelUserControl
            // 
            this.panelUserControl.Controls.Add(this.panelCommunicationChannelCombobox);
            this.panelUserControl.Controls.Add(this.mandatoryPanel1);
            this.panelUserControl.Controls.Add(this.panelCommunicationChannelTextbox);
            this.panelUserControl.Controls.Add(this.btnServiceDialog);
            this.panelUserControl.Controls.Add(this.labelDeviceId);
            this.panelUserControl.Controls.Add(this.labelCommunicationChannel);
            this.panelUserControl.Size = new System.Drawing.Size(432, 101);
            // 
            // labelCommunicationChannel
            // 
            this.labelCommunicationChannel.AutoSize = true;
            this.labelCommunicationChannel.Location = new System.Drawing.Point(12, 11);
            this.labelCommunicationChannel.Name = "labelCommunicationChannel";
            this.labelCommunicationChannel.Size = new System.Drawing.Size(125, 13);
            this.labelCommunicationChannel.TabIndex = 0;
            this.labelCommunicationChannel.Text = "Communication Channel:";
            // 
            // textBoxCommunicationChannel
            // 
            this.textBoxCommunicationChannel.Dock = System.Windows.Forms.DockStyle.Top;
            this.textBoxCommunicationChannel.Location = new System.Drawing.Point(2, 2);
            this.textBoxCommunicationChannel.Name = "textBoxCommunicationChannel";
            this.textBoxCommunicationChannel.Size = new System.Drawing.Size(237, 21);
            this.textBoxCommunicationChannel.TabIndex = 0;
            this.textBoxCommunicationChannel.TextChanged += new System.EventHandler(this.textBoxCommunicationChannel_TextChanged);
            // 
            // labelDeviceId
            // 
            this.labelDeviceId.AutoSize = true;
            this.labelDeviceId.Location = new System.Drawing.Point(12, 42);
            this.labelDeviceId.Name = "labelDeviceId";
            this.labelDeviceId.Size = new System.Drawing.Size(56, 13);
            this.labelDeviceId.TabIndex = 3;
            this.labelDeviceId.Text = "Device Id:";
            // 
            // textBoxDeviceId
            // 
            this.textBoxDeviceId.Dock = System.Windows.Forms.DockStyle.Top;
            this.textBoxDeviceId.Location = new System.Drawing.Point(2, 2);
            this.textBoxDeviceId.Name = "textBoxDeviceId";
            this.textBoxDeviceId.Size = new System.Drawing.Size(237, 21);
            this.textBoxDeviceId.TabIndex = 0;
            this.textBoxDeviceId.TextChanged += new System.EventHandler(this.textBoxDeviceId_TextChanged);
            // 
            // btnServiceDialog
            // 
            this.btnServiceDialog.Location = new System.Drawing.Point(15, 75);
            this.btnServiceDialog.Name = "btnServiceDialog";
            this.btnServiceDialog.Size = new System.Drawing.Size(137, 23);
            this.btnServiceDialog.TabIndex = 5;
            this.btnServiceDialog.Text = "Service Dialog";
            this.btnServiceDialog.UseVisualStyleBackColor = true;
            this.btnServiceDialog.Click += new System.EventHandler(this.btnServiceDialog_Click);
            // 
            // panelCommunicationChannelTextbox
            // 
            this.panelCommunicationChannelTextbox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                | System.Windows.Forms.AnchorStyles.Right)));
            this.panelCommunicationChannelTextbox.Controls.Add(this.textBoxCommunicationChannel);
            this.panelCommunicationChannelTextbox.Location = new System.Drawing.Point(179, 6);
            this.panelCommunicationChannelTextbox.Name = "panelCommunicationChannelTextbox";
            this.panelCommunicationChannelTextbox.Padding = new System.Windows.Forms.Padding(2);
            this.panelCommunicationChannelTextbox.Size = new System.Drawing.Size(241, 25);
            this.panelCommunicationChannelTextbox.TabIndex = 1;
            // 
            // mandatoryPanel1
            // 
            this.mandatoryPanel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                | System.Windows.Forms.AnchorStyles.Right)));
            this.mandatoryPanel1.Controls.Add(this.textBoxDeviceId);
            this.mandatoryPanel1.Location = new System.Drawing.Point(179, 37);
            this.mandatoryPanel1.Name = "mandatoryPanel1";
            this.mandatoryPanel1.Padding = new System.Windows.Forms.Padding(2);
            this.mandatoryPanel1.Size = new System.Drawing.Size(241, 25);
            this.mandatoryPanel1.TabIndex = 4;
            // 
            // panelCommunicationChannelCombobox
            // 
            this.panelCommunicationChannelCombobox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                | System.Windows.Forms.AnchorStyles.Right)));
            this.panelCommunicationChannelCombobox.Controls.Add(this.oneToOneCommunicationChannel);
            this.panelCommunicationChannelCombobox.Location = new System.Drawing.Point(179, 6);
            this.panelCommunicationChannelCombobox.Name = "panelCommunicationChannelCombobox";
            this.panelCommunicationChannelCombobox.Padding = new System.Windows.Forms.Padding(2);
            this.panelCommunicationChannelCombobox.Size = new System.Drawing.Size(242, 25);
            this.panelCommunicationChannelCombobox.TabIndex = 2;
            // 
            // oneToOneCommunicationChannel
            // 
            this.oneToOneCommunicationChannel.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneCommunicationChannel.ButtonBrowseImage")));
            this.oneToOneCommunicationChannel.ButtonBrowseVisible = false;
            this.oneToOneCommunicationChannel.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneCommunicationChannel.ButtonEditImage")));
            this.oneToOneCommunicationChannel.ButtonEditVisible = false;
            this.oneToOneCommunicationChannel.Dock = System.Windows.Forms.DockStyle.Top;
            this.oneToOneCommunicationChannel.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOneCommunicationChannel.Location = new System.Drawing.Point(2, 2);
            this.oneToOneCommunicationChannel.Name = "oneToOneCommunicationChannel";
            this.oneToOneCommunicationChannel.SelectedObject = null;
            this.oneToOneCommunicationChannel.Size = new System.Drawing.Size(238, 21);
            this.oneToOneCommunicationChannel.Sorted = false;
            this.oneToOneCommunicationChannel.TabIndex = 0;
            this.oneToOneCommunicationChannel.WithNullObject = false;
            this.oneToOneCommunicationChannel.SelectedObjectChanged += new System.EventHandler(this.oneToOneCommunicationChannel_SelectedObjectChanged);
            // 
            // FormFiscalDeviceConfiguration
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(56)))), ((int)(((byte)(63)))), ((int)(((byte)(70)))));
            this.ClientSize = new System.Drawing.Size(432, 187);
            this.MinimumSize = new System.Drawing.Size(259, 221);
            this.Name = "FormFiscalDeviceConfiguration";
            this.Text = "FormFiscalDeviceConfiguration";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
            this.panelHeader.ResumeLayout(false);
            this.panelHeader.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.panelUserControl.ResumeLayout(false);
            this.panelUserControl.PerformLayout();
            this.panelCommunicationChannelTextbox.ResumeLayout(false);
            this.panelCommunicationChannelTextbox.PerformLayout();
            this.mandatoryPanel1.ResumeLayout(false);
            this.mandatoryPanel1.PerformLayout();
            this.panelCommunicationChannelCombobox.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Label labelCommunicationChannel;
        private System.Windows.Forms.TextBox textBoxCommunicationChannel;
        private System.Windows.Forms.Label labelDeviceId;
        private System.Windows.Forms.TextBox textBoxDeviceId;
        private System.Windows.Forms.Button btnServiceDialog;
        private TorvoZo.Windows.Forms.MandatoryPanel panelCommunicationChannelTextbox;
        private TorvoZo.Windows.Forms.MandatoryPanel mandatoryPanel1;
        private TorvoZo.Windows.Forms.MandatoryPanel panelCommunicationChannelCombobox;
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneCommunicationChannel;
    }
}

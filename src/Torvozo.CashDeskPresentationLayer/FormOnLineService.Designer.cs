namespace Torvozo.CashDeskPresentationLayer {
    partial class FormOnLineService {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing) {
            if (disposing) {
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.textBoxServer);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.maskedTextBoxPortNumber);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.textBoxServiceAddress);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.maskedTextBoxTimeout);
                if (components != null) {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);

            if (this.Manager != null) {
                this.Manager.PropertyChanged -= new System.ComponentModel.PropertyChangedEventHandler(this.Manager_PropertyChanged);
            }
            this.Manager = null;
        }
        #region Windows Form Designer generated code

        private void InitializeComponent() {
            this.textBoxServer = new System.Windows.Forms.TextBox();
            this.maskedTextBoxPortNumber = new System.Windows.Forms.MaskedTextBox();
            this.maskedTextBoxTimeout = new System.Windows.Forms.MaskedTextBox();
            this.checkBoxUseSecuredProtocol = new System.Windows.Forms.CheckBox();
            this.labelServer = new System.Windows.Forms.Label();
            this.labelPortNumber = new System.Windows.Forms.Label();
            this.labelTimeout = new System.Windows.Forms.Label();
            this.textBoxServiceAddress = new System.Windows.Forms.TextBox();
            this.labelServiceAddress = new System.Windows.Forms.Label();
            this.labelFullAddress = new System.Windows.Forms.TextBox();
            this.groupBoxFullAddress = new System.Windows.Forms.GroupBox();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
            this.panelHeader.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.panelUserControl.SuspendLayout();
            this.groupBoxFullAddress.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelGlossaryDefinition
            // 
            this.labelGlossaryDefinition.Location = new System.Drawing.Point(54, 211);
            this.labelGlossaryDefinition.Size = new System.Drawing.Size(260, 52);
            // 
            // pictureBoxObjectImage
            // 
            this.pictureBoxObjectImage.Location = new System.Drawing.Point(8, 218);
            // 
            // panelHeader
            // 
            this.panelHeader.Size = new System.Drawing.Size(492, 26);
            // 
            // panelMain
            // 
            this.panelMain.Size = new System.Drawing.Size(492, 207);
            // 
            // panelUserControl
            // 
            this.panelUserControl.Controls.Add(this.groupBoxFullAddress);
            this.panelUserControl.Controls.Add(this.textBoxServiceAddress);
            this.panelUserControl.Controls.Add(this.labelServiceAddress);
            this.panelUserControl.Controls.Add(this.maskedTextBoxTimeout);
            this.panelUserControl.Controls.Add(this.maskedTextBoxPortNumber);
            this.panelUserControl.Controls.Add(this.textBoxServer);
            this.panelUserControl.Controls.Add(this.labelTimeout);
            this.panelUserControl.Controls.Add(this.labelPortNumber);
            this.panelUserControl.Controls.Add(this.labelServer);
            this.panelUserControl.Controls.Add(this.checkBoxUseSecuredProtocol);
            this.panelUserControl.Size = new System.Drawing.Size(492, 181);
            // 
            // textBoxServer
            // 
            this.textBoxServer.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            this.textBoxServer.Location = new System.Drawing.Point(179, 6);
            this.textBoxServer.Name = "textBoxServer";
            this.textBoxServer.Size = new System.Drawing.Size(301, 21);
            this.textBoxServer.TabIndex = 1;
            this.textBoxServer.TextChanged += new System.EventHandler(this.textBoxServer_TextChanged);
            // 
            // maskedTextBoxPortNumber
            // 
            this.maskedTextBoxPortNumber.Location = new System.Drawing.Point(179, 33);
            this.maskedTextBoxPortNumber.Mask = "00000";
            this.maskedTextBoxPortNumber.Name = "maskedTextBoxPortNumber";
            this.maskedTextBoxPortNumber.PromptChar = ' ';
            this.maskedTextBoxPortNumber.Size = new System.Drawing.Size(83, 21);
            this.maskedTextBoxPortNumber.TabIndex = 3;
            this.maskedTextBoxPortNumber.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals;
            this.maskedTextBoxPortNumber.TextChanged += new System.EventHandler(this.maskedTextBoxPortNumber_TextChanged);
            // 
            // maskedTextBoxTimeout
            // 
            this.maskedTextBoxTimeout.Location = new System.Drawing.Point(179, 87);
            this.maskedTextBoxTimeout.Mask = "000000";
            this.maskedTextBoxTimeout.Name = "maskedTextBoxTimeout";
            this.maskedTextBoxTimeout.PromptChar = ' ';
            this.maskedTextBoxTimeout.Size = new System.Drawing.Size(83, 21);
            this.maskedTextBoxTimeout.TabIndex = 8;
            this.maskedTextBoxTimeout.TextChanged += new System.EventHandler(this.maskedTextBoxTimeout_TextChanged);
            // 
            // checkBoxUseSecuredProtocol
            // 
            this.checkBoxUseSecuredProtocol.AutoSize = true;
            this.checkBoxUseSecuredProtocol.Location = new System.Drawing.Point(268, 35);
            this.checkBoxUseSecuredProtocol.Name = "checkBoxUseSecuredProtocol";
            this.checkBoxUseSecuredProtocol.Size = new System.Drawing.Size(128, 17);
            this.checkBoxUseSecuredProtocol.TabIndex = 4;
            this.checkBoxUseSecuredProtocol.Text = "Use Secured Protocol";
            this.checkBoxUseSecuredProtocol.UseVisualStyleBackColor = true;
            this.checkBoxUseSecuredProtocol.CheckedChanged += new System.EventHandler(this.checkBoxUseSecuredProtocol_CheckedChanged);
            // 
            // labelServer
            // 
            this.labelServer.AutoSize = true;
            this.labelServer.Location = new System.Drawing.Point(12, 9);
            this.labelServer.Name = "labelServer";
            this.labelServer.Size = new System.Drawing.Size(43, 13);
            this.labelServer.TabIndex = 0;
            this.labelServer.Text = "Server:";
            // 
            // labelPortNumber
            // 
            this.labelPortNumber.AutoSize = true;
            this.labelPortNumber.Location = new System.Drawing.Point(12, 36);
            this.labelPortNumber.Name = "labelPortNumber";
            this.labelPortNumber.Size = new System.Drawing.Size(71, 13);
            this.labelPortNumber.TabIndex = 2;
            this.labelPortNumber.Text = "Port Number:";
            // 
            // labelTimeout
            // 
            this.labelTimeout.AutoSize = true;
            this.labelTimeout.Location = new System.Drawing.Point(12, 90);
            this.labelTimeout.Name = "labelTimeout";
            this.labelTimeout.Size = new System.Drawing.Size(49, 13);
            this.labelTimeout.TabIndex = 7;
            this.labelTimeout.Text = "Timeout:";
            // 
            // textBoxServiceAddress
            // 
            this.textBoxServiceAddress.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            this.textBoxServiceAddress.Location = new System.Drawing.Point(179, 60);
            this.textBoxServiceAddress.Name = "textBoxServiceAddress";
            this.textBoxServiceAddress.Size = new System.Drawing.Size(301, 21);
            this.textBoxServiceAddress.TabIndex = 6;
            this.textBoxServiceAddress.TextChanged += new System.EventHandler(this.textBoxServiceAddress_TextChanged);
            // 
            // labelServiceAddress
            // 
            this.labelServiceAddress.AutoSize = true;
            this.labelServiceAddress.Location = new System.Drawing.Point(12, 63);
            this.labelServiceAddress.Name = "labelServiceAddress";
            this.labelServiceAddress.Size = new System.Drawing.Size(88, 13);
            this.labelServiceAddress.TabIndex = 5;
            this.labelServiceAddress.Text = "Service Address:";
            // 
            // labelFullAddress
            // 
            this.labelFullAddress.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.labelFullAddress.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelFullAddress.Location = new System.Drawing.Point(6, 17);
            this.labelFullAddress.Multiline = true;
            this.labelFullAddress.Name = "labelFullAddress";
            this.labelFullAddress.ReadOnly = true;
            this.labelFullAddress.ShortcutsEnabled = false;
            this.labelFullAddress.Size = new System.Drawing.Size(456, 40);
            this.labelFullAddress.TabIndex = 0;
            this.labelFullAddress.Text = "https://203.0.113.13:8080/webservice/sc/services/DTASalesServiceInterfacePort";
            // 
            // groupBoxFullAddress
            // 
            this.groupBoxFullAddress.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
            this.groupBoxFullAddress.Controls.Add(this.labelFullAddress);
            this.groupBoxFullAddress.Location = new System.Drawing.Point(12, 114);
            this.groupBoxFullAddress.Name = "groupBoxFullAddress";
            this.groupBoxFullAddress.Padding = new System.Windows.Forms.Padding(6, 3, 6, 3);
            this.groupBoxFullAddress.Size = new System.Drawing.Size(468, 60);
            this.groupBoxFullAddress.TabIndex = 9;
            this.groupBoxFullAddress.TabStop = false;
            this.groupBoxFullAddress.Text = "Full Address";
            // 
            // FormOnLineService
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(492, 267);
            this.Name = "FormOnLineService";
            this.Text = "FormOnLineService";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
            this.panelHeader.ResumeLayout(false);
            this.panelHeader.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.panelUserControl.ResumeLayout(false);
            this.panelUserControl.PerformLayout();
            this.groupBoxFullAddress.ResumeLayout(false);
            this.groupBoxFullAddress.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        private System.Windows.Forms.TextBox textBoxServer;
        private System.Windows.Forms.Label labelPortNumber;
        private System.Windows.Forms.Label labelServer;
        private System.Windows.Forms.CheckBox checkBoxUseSecuredProtocol;
        private System.Windows.Forms.MaskedTextBox maskedTextBoxTimeout;
        private System.Windows.Forms.MaskedTextBox maskedTextBoxPortNumber;
        private System.Windows.Forms.Label labelTimeout;
        private System.Windows.Forms.TextBox textBoxServiceAddress;
        private System.Windows.Forms.Label labelServiceAddress;
        private System.Windows.Forms.GroupBox groupBoxFullAddress;
        private System.Windows.Forms.TextBox labelFullAddress;
    }
}

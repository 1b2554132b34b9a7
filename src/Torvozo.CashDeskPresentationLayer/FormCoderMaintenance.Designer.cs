namespace Torvozo.CashDeskPresentationLayer
{
    partial class FormCoderMaintenance
    {
        /// <summary>
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.Label lblSerialNumber;
        private System.Windows.Forms.TextBox txtDeviceVersion;
        private System.Windows.Forms.Label lblVersion;
        private System.Windows.Forms.Label lblDeviceSerialNumber;
        private System.Windows.Forms.Button cmdTestThermoHead;
        private System.Windows.Forms.Button cmdCleanThermoHead;
        private System.Windows.Forms.Button cmdUpdateFirmware;
        private System.Windows.Forms.OpenFileDialog openFileDialog;

        #region Vom Windows Form-Designer generierter Code

        /// <summary>
        /// Erforderliche Methode für die Designerunterstützung.
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblSerialNumber = new System.Windows.Forms.Label();
            this.lblDeviceSerialNumber = new System.Windows.Forms.Label();
            this.lblVersion = new System.Windows.Forms.Label();
            this.txtDeviceVersion = new System.Windows.Forms.TextBox();
            this.cmdUpdateFirmware = new System.Windows.Forms.Button();
            this.cmdCleanThermoHead = new System.Windows.Forms.Button();
            this.cmdTestThermoHead = new System.Windows.Forms.Button();
            this.openFileDialog = new System.Windows.Forms.OpenFileDialog();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
            this.panelHeader.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.panelUserControl.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelHeader
            // 
            this.panelHeader.Size = new System.Drawing.Size(592, 26);
            // 
            // panelMain
            // 
            this.panelMain.Size = new System.Drawing.Size(592, 301);
            // 
            // panelUserControl
            // 
            this.panelUserControl.Controls.Add(this.cmdTestThermoHead);
            this.panelUserControl.Controls.Add(this.cmdCleanThermoHead);
            this.panelUserControl.Controls.Add(this.cmdUpdateFirmware);
            this.panelUserControl.Controls.Add(this.txtDeviceVersion);
            this.panelUserControl.Controls.Add(this.lblVersion);
            this.panelUserControl.Controls.Add(this.lblDeviceSerialNumber);
            this.panelUserControl.Controls.Add(this.lblSerialNumber);
            // 
            // lblSerialNumber
            // 
            this.lblSerialNumber.AutoSize = true;
            this.lblSerialNumber.Location = new System.Drawing.Point(12, 19);
            this.lblSerialNumber.Name = "lblSerialNumber";
            this.lblSerialNumber.Size = new System.Drawing.Size(80, 13);
            this.lblSerialNumber.TabIndex = 0;
            this.lblSerialNumber.Text = "lblSerialNumber";
            // 
            // lblDeviceSerialNumber
            // 
            this.lblDeviceSerialNumber.AutoSize = true;
            this.lblDeviceSerialNumber.Location = new System.Drawing.Point(119, 19);
            this.lblDeviceSerialNumber.Name = "lblDeviceSerialNumber";
            this.lblDeviceSerialNumber.Size = new System.Drawing.Size(112, 13);
            this.lblDeviceSerialNumber.TabIndex = 1;
            this.lblDeviceSerialNumber.Text = "lblDeviceSerialNumber";
            // 
            // lblVersion
            // 
            this.lblVersion.AutoSize = true;
            this.lblVersion.Location = new System.Drawing.Point(12, 43);
            this.lblVersion.Name = "lblVersion";
            this.lblVersion.Size = new System.Drawing.Size(52, 13);
            this.lblVersion.TabIndex = 2;
            this.lblVersion.Text = "lblVersion";
            // 
            // txtDeviceVersion
            // 
            this.txtDeviceVersion.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtDeviceVersion.Location = new System.Drawing.Point(11, 59);
            this.txtDeviceVersion.Multiline = true;
            this.txtDeviceVersion.Name = "txtDeviceVersion";
            this.txtDeviceVersion.ReadOnly = true;
            this.txtDeviceVersion.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtDeviceVersion.Size = new System.Drawing.Size(573, 98);
            this.txtDeviceVersion.TabIndex = 3;
            this.txtDeviceVersion.TabStop = false;
            // 
            // cmdUpdateFirmware
            // 
            this.cmdUpdateFirmware.Location = new System.Drawing.Point(11, 221);
            this.cmdUpdateFirmware.Name = "cmdUpdateFirmware";
            this.cmdUpdateFirmware.Size = new System.Drawing.Size(209, 23);
            this.cmdUpdateFirmware.TabIndex = 6;
            this.cmdUpdateFirmware.Text = "cmdUpdateFirmware";
            this.cmdUpdateFirmware.UseVisualStyleBackColor = true;
            this.cmdUpdateFirmware.Click += new System.EventHandler(this.cmdUpgradeFirmware_Click);
            // 
            // cmdCleanThermoHead
            // 
            this.cmdCleanThermoHead.Location = new System.Drawing.Point(11, 192);
            this.cmdCleanThermoHead.Name = "cmdCleanThermoHead";
            this.cmdCleanThermoHead.Size = new System.Drawing.Size(210, 23);
            this.cmdCleanThermoHead.TabIndex = 5;
            this.cmdCleanThermoHead.Text = "cmdCleanThermoHead";
            this.cmdCleanThermoHead.UseVisualStyleBackColor = true;
            this.cmdCleanThermoHead.Click += new System.EventHandler(this.cmdCleanThermoHead_Click);
            // 
            // cmdTestThermoHead
            // 
            this.cmdTestThermoHead.Location = new System.Drawing.Point(11, 163);
            this.cmdTestThermoHead.Name = "cmdTestThermoHead";
            this.cmdTestThermoHead.Size = new System.Drawing.Size(210, 23);
            this.cmdTestThermoHead.TabIndex = 4;
            this.cmdTestThermoHead.Text = "cmdTestThermoHead";
            this.cmdTestThermoHead.UseVisualStyleBackColor = true;
            this.cmdTestThermoHead.Click += new System.EventHandler(this.cmdTestPrint_Click);
            // 
            // openFileDialog
            // 
            this.openFileDialog.FileName = "openFileDialog1";
            // 
            // FormCoderMaintenance
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.ClientSize = new System.Drawing.Size(592, 366);
            this.Name = "FormCoderMaintenance";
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

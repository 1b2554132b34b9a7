namespace TorvoZo.Devices.Gui
{
    partial class DeviceMainForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DeviceMainForm));
            this.tlsDeviceConfig = new System.Windows.Forms.ToolStrip();
            this.toolStripLabel1 = new System.Windows.Forms.ToolStripLabel();
            this.tlsDeviceCmbDeviceType = new System.Windows.Forms.ToolStripComboBox();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.tlsDeviceCmbPort = new System.Windows.Forms.ToolStripComboBox();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.tlsDeviceBtnConfig = new System.Windows.Forms.ToolStripButton();
            this.tlsDeviceStatus = new System.Windows.Forms.StatusStrip();
            this.tlsDeviceStatusLblPowerState = new System.Windows.Forms.ToolStripStatusLabel();
            this.tlsDeviceConfig.SuspendLayout();
            this.tlsDeviceStatus.SuspendLayout();
            this.SuspendLayout();
            // 
            // tlsDeviceConfig
            // 
            this.tlsDeviceConfig.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripLabel1,
            this.tlsDeviceCmbDeviceType,
            this.toolStripSeparator1,
            this.tlsDeviceCmbPort,
            this.toolStripSeparator2,
            this.tlsDeviceBtnConfig});
            resources.ApplyResources(this.tlsDeviceConfig, "tlsDeviceConfig");
            this.tlsDeviceConfig.Name = "tlsDeviceConfig";
            // 
            // toolStripLabel1
            // 
            this.toolStripLabel1.Name = "toolStripLabel1";
            resources.ApplyResources(this.toolStripLabel1, "toolStripLabel1");
            // 
            // tlsDeviceCmbDeviceType
            // 
            this.tlsDeviceCmbDeviceType.Name = "tlsDeviceCmbDeviceType";
            resources.ApplyResources(this.tlsDeviceCmbDeviceType, "tlsDeviceCmbDeviceType");
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // tlsDeviceCmbPort
            // 
            this.tlsDeviceCmbPort.Name = "tlsDeviceCmbPort";
            resources.ApplyResources(this.tlsDeviceCmbPort, "tlsDeviceCmbPort");
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
            // 
            // tlsDeviceBtnConfig
            // 
            resources.ApplyResources(this.tlsDeviceBtnConfig, "tlsDeviceBtnConfig");
            this.tlsDeviceBtnConfig.Name = "tlsDeviceBtnConfig";
            // 
            // tlsDeviceStatus
            // 
            this.tlsDeviceStatus.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tlsDeviceStatusLblPowerState});
            resources.ApplyResources(this.tlsDeviceStatus, "tlsDeviceStatus");
            this.tlsDeviceStatus.Name = "tlsDeviceStatus";
            // 
            // tlsDeviceStatusLblPowerState
            // 
            this.tlsDeviceStatusLblPowerState.Name = "tlsDeviceStatusLblPowerState";
            resources.ApplyResources(this.tlsDeviceStatusLblPowerState, "tlsDeviceStatusLblPowerState");
            this.tlsDeviceStatusLblPowerState.Spring = true;
            // 
            // DeviceMainForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tlsDeviceStatus);
            this.Controls.Add(this.tlsDeviceConfig);
            this.Name = "DeviceMainForm";
            this.tlsDeviceConfig.ResumeLayout(false);
            this.tlsDeviceConfig.PerformLayout();
            this.tlsDeviceStatus.ResumeLayout(false);
            this.tlsDeviceStatus.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.ToolStrip tlsDeviceConfig;
        private System.Windows.Forms.ToolStripLabel toolStripLabel1;
        private System.Windows.Forms.ToolStripComboBox tlsDeviceCmbDeviceType;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripComboBox tlsDeviceCmbPort;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripButton tlsDeviceBtnConfig;
        private System.Windows.Forms.StatusStrip tlsDeviceStatus;
        private System.Windows.Forms.ToolStripStatusLabel tlsDeviceStatusLblPowerState;

    }
}

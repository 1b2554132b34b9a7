namespace TorvoZo.Devices.Gui
{
    partial class FirmwareUpdateForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.Label lblProgress;
        private System.Windows.Forms.ProgressBar progressBarUpdate;
        private System.Windows.Forms.Label lblHint;
        private System.Windows.Forms.Label lblHeader;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FirmwareUpdateForm));
            this.lblProgress = new System.Windows.Forms.Label();
            this.progressBarUpdate = new System.Windows.Forms.ProgressBar();
            this.lblHint = new System.Windows.Forms.Label();
            this.lblHeader = new System.Windows.Forms.Label();
            this.lblHintManualSwitchOn = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // lblProgress
            // 
            resources.ApplyResources(this.lblProgress, "lblProgress");
            this.lblProgress.Name = "lblProgress";
            // 
            // progressBarUpdate
            // 
            resources.ApplyResources(this.progressBarUpdate, "progressBarUpdate");
            this.progressBarUpdate.Name = "progressBarUpdate";
            this.progressBarUpdate.Step = 1;
            // 
            // lblHint
            // 
            resources.ApplyResources(this.lblHint, "lblHint");
            this.lblHint.Name = "lblHint";
            // 
            // lblHeader
            // 
            resources.ApplyResources(this.lblHeader, "lblHeader");
            this.lblHeader.Name = "lblHeader";
            // 
            // lblHintManualSwitchOn
            // 
            resources.ApplyResources(this.lblHintManualSwitchOn, "lblHintManualSwitchOn");
            this.lblHintManualSwitchOn.ForeColor = System.Drawing.Color.Red;
            this.lblHintManualSwitchOn.Name = "lblHintManualSwitchOn";
            // 
            // FirmwareUpdateForm
            // 
            resources.ApplyResources(this, "$this");
            this.ControlBox = false;
            this.Controls.Add(this.lblHint);
            this.Controls.Add(this.lblHintManualSwitchOn);
            this.Controls.Add(this.lblHeader);
            this.Controls.Add(this.progressBarUpdate);
            this.Controls.Add(this.lblProgress);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FirmwareUpdateForm";
            this.Shown += new System.EventHandler(this.FirmwareUpdateForm_Shown);
            this.ResumeLayout(false);
        }
        #endregion

        private System.Windows.Forms.Label lblHintManualSwitchOn;
    }
}

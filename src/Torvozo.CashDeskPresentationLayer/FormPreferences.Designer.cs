namespace Torvozo.CashDeskPresentationLayer
{
  partial class FormPreferences
  {
    private System.ComponentModel.IContainer components;
    private System.Windows.Forms.Panel panelCheckStatus;
    private System.Windows.Forms.Label labelCheckStatus;
    private TorvoZo.Windows.Forms.NumericBox numericBoxCheckStatus;
    private System.Windows.Forms.Label labelCheckStatusEveryXMinutes;
    private System.Windows.Forms.Panel panelDeadline;
    private System.Windows.Forms.Label labelDeadline;
    private TorvoZo.Windows.Forms.NumericBox numericBoxDeadline;
    private System.Windows.Forms.Label labelDeadlineXMinutes;
    private System.Windows.Forms.CheckBox checkBoxDynamic;

    #region Windows Form Designer generated code

    private void InitializeComponent()
    {
      this.panelCheckStatus = new System.Windows.Forms.Panel();
      this.labelCheckStatus = new System.Windows.Forms.Label();
      this.numericBoxCheckStatus = new TorvoZo.Windows.Forms.NumericBox();
      this.labelCheckStatusEveryXMinutes = new System.Windows.Forms.Label();
      this.panelDeadline = new System.Windows.Forms.Panel();
      this.labelDeadline = new System.Windows.Forms.Label();
      this.numericBoxDeadline = new TorvoZo.Windows.Forms.NumericBox();
      this.labelDeadlineXMinutes = new System.Windows.Forms.Label();
      this.checkBoxDynamic = new System.Windows.Forms.CheckBox();
      ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
      this.panelHeader.SuspendLayout();
      this.panelMain.SuspendLayout();
      this.panelUserControl.SuspendLayout();
      this.panelCheckStatus.SuspendLayout();
      this.panelDeadline.SuspendLayout();
      this.SuspendLayout();
      // 
      // panelHeader
      // 
      this.panelHeader.Size = new System.Drawing.Size(592, 26);
      // 
      // panelMain
      // 
      this.panelMain.Size = new System.Drawing.Size(592, 301);
      this.panelHeader.TabIndex = 0;
      // 
      // panelUserControl
      // 
      this.panelUserControl.Controls.Add(this.checkBoxDynamic);
      this.panelUserControl.Controls.Add(this.panelDeadline);
      this.panelUserControl.Controls.Add(this.panelCheckStatus);
      this.panelUserControl.TabIndex = 1;
      // 
      // panelCheckStatus
      // 
      this.panelCheckStatus.Controls.Add(this.labelCheckStatus);
      this.panelCheckStatus.Controls.Add(this.numericBoxCheckStatus);
      this.panelCheckStatus.Controls.Add(this.labelCheckStatusEveryXMinutes);
      this.panelCheckStatus.Location = new System.Drawing.Point(3, 6);
      this.panelCheckStatus.Name = "panelCheckStatus";
      this.panelCheckStatus.Size = new System.Drawing.Size(586, 34);
      this.panelCheckStatus.TabIndex = 0;
      // 
      // labelCheckStatus
      // 
      this.labelCheckStatus.AutoSize = true;
      this.labelCheckStatus.Location = new System.Drawing.Point(2, 7);
      this.labelCheckStatus.Name = "labelCheckStatus";
      this.labelCheckStatus.Size = new System.Drawing.Size(91, 13);
      this.labelCheckStatus.TabIndex = 0;
      this.labelCheckStatus.Text = "On-Line Services:";
      // 
      // numericBoxCheckStatus
      // 
      this.numericBoxCheckStatus.Location = new System.Drawing.Point(204, 4);
      this.numericBoxCheckStatus.Name = "numericBoxCheckStatus";
      this.numericBoxCheckStatus.Size = new System.Drawing.Size(49, 21);
      this.numericBoxCheckStatus.TabIndex = 1;
      this.numericBoxCheckStatus.Text = "0";
      this.numericBoxCheckStatus.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
      this.numericBoxCheckStatus.Value = 0D;
      this.numericBoxCheckStatus.ValueChanged += new System.EventHandler(this.numericBoxCheckStatus_ValueChanged);
      // 
      // labelCheckStatusEveryXMinutes
      // 
      this.labelCheckStatusEveryXMinutes.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.labelCheckStatusEveryXMinutes.Location = new System.Drawing.Point(262, 7);
      this.labelCheckStatusEveryXMinutes.Name = "labelCheckStatusEveryXMinutes";
      this.labelCheckStatusEveryXMinutes.Size = new System.Drawing.Size(311, 18);
      this.labelCheckStatusEveryXMinutes.TabIndex = 2;
      this.labelCheckStatusEveryXMinutes.Text = "-> Check status every 10 minutes.";
      // 
      // panelDeadline
      // 
      this.panelDeadline.Controls.Add(this.labelDeadline);
      this.panelDeadline.Controls.Add(this.numericBoxDeadline);
      this.panelDeadline.Controls.Add(this.labelDeadlineXMinutes);
      this.panelDeadline.Location = new System.Drawing.Point(3, 43);
      this.panelDeadline.Name = "panelDeadline";
      this.panelDeadline.Size = new System.Drawing.Size(586, 34);
      this.panelDeadline.TabIndex = 1;
      // 
      // labelDeadline
      // 
      this.labelDeadline.AutoSize = true;
      this.labelDeadline.Location = new System.Drawing.Point(2, 7);
      this.labelDeadline.Name = "labelDeadline";
      this.labelDeadline.Size = new System.Drawing.Size(141, 13);
      this.labelDeadline.TabIndex = 0;
      this.labelDeadline.Text = "Deadline Before Production:";
      // 
      // numericBoxDeadline
      // 
      this.numericBoxDeadline.Location = new System.Drawing.Point(204, 4);
      this.numericBoxDeadline.Name = "numericBoxDeadline";
      this.numericBoxDeadline.Size = new System.Drawing.Size(49, 21);
      this.numericBoxDeadline.TabIndex = 1;
      this.numericBoxDeadline.Text = "0";
      this.numericBoxDeadline.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
      this.numericBoxDeadline.Value = 0D;
      this.numericBoxDeadline.ValueChanged += new System.EventHandler(this.numericBoxDeadline_ValueChanged);
      // 
      // labelDeadlineXMinutes
      // 
      this.labelDeadlineXMinutes.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.labelDeadlineXMinutes.Location = new System.Drawing.Point(262, 7);
      this.labelDeadlineXMinutes.Name = "labelDeadlineXMinutes";
      this.labelDeadlineXMinutes.Size = new System.Drawing.Size(318, 18);
      this.labelDeadlineXMinutes.TabIndex = 2;
      this.labelDeadlineXMinutes.Text = "-> Show the created reservation it has there 10 minutes.";
      // 
      // checkBoxDynamic
      // 
      this.checkBoxDynamic.AutoSize = true;
      this.checkBoxDynamic.Location = new System.Drawing.Point(8, 86);
      this.checkBoxDynamic.Name = "checkBoxDynamic";
      this.checkBoxDynamic.Size = new System.Drawing.Size(118, 17);
      this.checkBoxDynamic.TabIndex = 2;
      this.checkBoxDynamic.Text = "Use Dynamic Prices";
      this.checkBoxDynamic.UseVisualStyleBackColor = true;
      this.checkBoxDynamic.Visible = false;
      this.checkBoxDynamic.CheckedChanged += new System.EventHandler(this.checkBoxDynamic_CheckedChanged);
      // 
      // FormPreferences
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(592, 366);
      this.Name = "FormPreferences";
      this.Text = "FormPreferences";
      ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
      this.panelHeader.ResumeLayout(false);
      this.panelHeader.PerformLayout();
      this.panelMain.ResumeLayout(false);
      this.panelUserControl.ResumeLayout(false);
      this.panelUserControl.PerformLayout();
      this.panelCheckStatus.ResumeLayout(false);
      this.panelCheckStatus.PerformLayout();
      this.panelDeadline.ResumeLayout(false);
      this.panelDeadline.PerformLayout();
      this.ResumeLayout(false);
      this.PerformLayout();
    }

    #endregion
  }
}

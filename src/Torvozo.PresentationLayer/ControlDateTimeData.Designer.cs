namespace Torvozo.PresentationLayer
{
    partial class ControlDateTimeData
    {
        private System.ComponentModel.IContainer components = null;

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.panelLabelName = new System.Windows.Forms.Panel();
            this.labelName = new System.Windows.Forms.Label();
            this.panelMain = new System.Windows.Forms.Panel();
            this.panelValue = new System.Windows.Forms.FlowLayoutPanel();
            this.dateTimePickerTime = new System.Windows.Forms.DateTimePicker();
            this.dateTimePickerDate = new System.Windows.Forms.DateTimePicker();
            this.panelLabelName.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.panelValue.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelLabelName
            // 
            this.panelLabelName.Controls.Add(this.labelName);
            this.panelLabelName.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelLabelName.Location = new System.Drawing.Point(0, 0);
            this.panelLabelName.Name = "panelLabelName";
            this.panelLabelName.Size = new System.Drawing.Size(341, 26);
            this.panelLabelName.TabIndex = 0;
            // 
            // labelName
            // 
            this.labelName.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelName.Location = new System.Drawing.Point(0, 0);
            this.labelName.Name = "labelName";
            this.labelName.Size = new System.Drawing.Size(341, 26);
            this.labelName.TabIndex = 0;
            this.labelName.Text = "labelName";
            this.labelName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // panelMain
            // 
            this.panelMain.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom
                | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.panelMain.Controls.Add(this.panelValue);
            this.panelMain.Controls.Add(this.panelLabelName);
            this.panelMain.Location = new System.Drawing.Point(3, 3);
            this.panelMain.Name = "panelMain";
            this.panelMain.Size = new System.Drawing.Size(341, 46);
            this.panelMain.TabIndex = 1;
            // 
            // panelValue
            // 
            this.panelValue.Controls.Add(this.dateTimePickerDate);
            this.panelValue.Controls.Add(this.dateTimePickerTime);
            this.panelValue.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelValue.Location = new System.Drawing.Point(0, 26);
            this.panelValue.Name = "panelValue";
            this.panelValue.Size = new System.Drawing.Size(341, 20);
            this.panelValue.TabIndex = 0;
            // 
            // dateTimePickerTime
            // 
            this.dateTimePickerTime.Format = System.Windows.Forms.DateTimePickerFormat.Time;
            this.dateTimePickerTime.Location = new System.Drawing.Point(103, 0);
            this.dateTimePickerTime.Margin = new System.Windows.Forms.Padding(0, 0, 6, 0);
            this.dateTimePickerTime.Name = "dateTimePickerTime";
            this.dateTimePickerTime.ShowUpDown = true;
            this.dateTimePickerTime.Size = new System.Drawing.Size(77, 20);
            this.dateTimePickerTime.TabIndex = 1;
            this.dateTimePickerTime.ValueChanged += new System.EventHandler(this.dateTimePickers_ValueChanged);
            // 
            // dateTimePickerDate
            // 
            this.dateTimePickerDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dateTimePickerDate.Location = new System.Drawing.Point(0, 0);
            this.dateTimePickerDate.Margin = new System.Windows.Forms.Padding(0, 0, 6, 0);
            this.dateTimePickerDate.Name = "dateTimePickerDate";
            this.dateTimePickerDate.Size = new System.Drawing.Size(97, 20);
            this.dateTimePickerDate.TabIndex = 0;
            this.dateTimePickerDate.ValueChanged += new System.EventHandler(this.dateTimePickers_ValueChanged);
            // 
            // ControlDateTimeData
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.panelMain);
            this.Name = "ControlDateTimeData";
            this.Size = new System.Drawing.Size(347, 52);
            this.panelLabelName.ResumeLayout(false);
            this.panelMain.ResumeLayout(false);
            this.panelValue.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.Panel panelLabelName;
        private System.Windows.Forms.Label labelName;
        private System.Windows.Forms.Panel panelMain;
        private System.Windows.Forms.FlowLayoutPanel panelValue;
        private System.Windows.Forms.DateTimePicker dateTimePickerTime;
        private System.Windows.Forms.DateTimePicker dateTimePickerDate;
    }
}

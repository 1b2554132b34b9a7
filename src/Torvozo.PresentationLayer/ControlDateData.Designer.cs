namespace Torvozo.PresentationLayer
{
    partial class ControlDateData
    {
        private System.ComponentModel.IContainer components = null;

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.panelLabelName = new System.Windows.Forms.Panel();
            this.labelName = new System.Windows.Forms.Label();
            this.panelMain = new System.Windows.Forms.Panel();
            this.panelValue = new System.Windows.Forms.Panel();
            this.monthCalendar = new System.Windows.Forms.MonthCalendar();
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
            this.panelLabelName.Size = new System.Drawing.Size(357, 26);
            this.panelLabelName.TabIndex = 0;
            // 
            // labelName
            // 
            this.labelName.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelName.Location = new System.Drawing.Point(0, 0);
            this.labelName.Name = "labelName";
            this.labelName.Size = new System.Drawing.Size(357, 26);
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
            this.panelMain.Location = new System.Drawing.Point(0, 0);
            this.panelMain.Name = "panelMain";
            this.panelMain.Size = new System.Drawing.Size(357, 321);
            this.panelMain.TabIndex = 1;
            // 
            // panelValue
            // 
            this.panelValue.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom
                | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.panelValue.Controls.Add(this.monthCalendar);
            this.panelValue.Location = new System.Drawing.Point(0, 26);
            this.panelValue.Name = "panelValue";
            this.panelValue.Size = new System.Drawing.Size(357, 295);
            this.panelValue.TabIndex = 0;
            // 
            // monthCalendar
            // 
            this.monthCalendar.CalendarDimensions = new System.Drawing.Size(2, 2);
            this.monthCalendar.Dock = System.Windows.Forms.DockStyle.Fill;
            this.monthCalendar.Location = new System.Drawing.Point(0, 0);
            this.monthCalendar.MaxSelectionCount = 1;
            this.monthCalendar.Name = "monthCalendar";
            this.monthCalendar.TabIndex = 0;
            this.monthCalendar.TitleBackColor = System.Drawing.Color.FromArgb(97, 106, 116);
            this.monthCalendar.TitleForeColor = System.Drawing.Color.FromArgb(255, 178, 25);
            this.monthCalendar.DateChanged += new System.Windows.Forms.DateRangeEventHandler(this.monthCalendar_DateChanged);
            // 
            // ControlDateData
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.panelMain);
            this.Name = "ControlDateData";
            this.Size = new System.Drawing.Size(360, 324);
            this.panelLabelName.ResumeLayout(false);
            this.panelMain.ResumeLayout(false);
            this.panelValue.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.Panel panelLabelName;
        private System.Windows.Forms.Label labelName;
        private System.Windows.Forms.Panel panelMain;
        private System.Windows.Forms.Panel panelValue;
        private System.Windows.Forms.MonthCalendar monthCalendar;
    }
}

namespace Torvozo.PresentationLayer
{
  partial class FormDateTimeSelection
  {
    /// <summary>
    /// Required designer variables.
    /// </summary>
    private System.ComponentModel.IContainer components = null;

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.dateTimePickerDateTimeDate);
        TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.dateTimePickerDateTimeTime);
        TorvoZo.Windows.Forms.TouchScreenExtension.RemoveOverlay(this.monthCalendar);
        TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.dateTimePickerTime);

        if (_datePickerPad != null)
        {
          _datePickerPad.Dispose();
          _datePickerPad = null;
        }//if

        if (components != null)
        {
          components.Dispose();
        }//if
      }//if
      base.Dispose(disposing);

      Manager = null;
    }

    #region Windows Form Designer generated code

    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      this.groupBoxTime = new System.Windows.Forms.GroupBox();
      this.dateTimePickerTime = new System.Windows.Forms.DateTimePicker();
      this.groupBoxDate = new System.Windows.Forms.GroupBox();
      this.monthCalendar = new System.Windows.Forms.MonthCalendar();
      this.flowLayoutPanel = new System.Windows.Forms.FlowLayoutPanel();
      this.groupBoxDateTime = new System.Windows.Forms.GroupBox();
      this.dateTimePickerDateTimeDate = new System.Windows.Forms.DateTimePicker();
      this.dateTimePickerDateTimeTime = new System.Windows.Forms.DateTimePicker();
      ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
      this.panelHeader.SuspendLayout();
      this.panelMain.SuspendLayout();
      this.panelUserControl.SuspendLayout();
      this.groupBoxTime.SuspendLayout();
      this.groupBoxDate.SuspendLayout();
      this.flowLayoutPanel.SuspendLayout();
      this.groupBoxDateTime.SuspendLayout();
      this.SuspendLayout();
      // 
      // labelGlossaryDefinition
      // 
      this.labelGlossaryDefinition.Location = new System.Drawing.Point(54, 560);
      this.labelGlossaryDefinition.Size = new System.Drawing.Size(147, 52);
      // 
      // pictureBoxObjectImage
      // 
      this.pictureBoxObjectImage.Location = new System.Drawing.Point(8, 567);
      // 
      // panelHeader
      // 
      this.panelHeader.Size = new System.Drawing.Size(379, 26);
      this.panelHeader.TabIndex = 0;
      // 
      // panelMain
      // 
      this.panelMain.Size = new System.Drawing.Size(379, 556);
      // 
      // panelUserControl
      // 
      this.panelUserControl.Controls.Add(this.flowLayoutPanel);
      this.panelUserControl.Size = new System.Drawing.Size(379, 530);
      // 
      // groupBoxTime
      // 
      this.groupBoxTime.Controls.Add(this.dateTimePickerTime);
      this.groupBoxTime.Location = new System.Drawing.Point(3, 385);
      this.groupBoxTime.Name = "groupBoxTime";
      this.groupBoxTime.Size = new System.Drawing.Size(368, 48);
      this.groupBoxTime.TabIndex = 0;
      this.groupBoxTime.TabStop = false;
      this.groupBoxTime.Text = "Time";
      this.groupBoxTime.Visible = false;
      // 
      // dateTimePickerTime
      // 
      this.dateTimePickerTime.Format = System.Windows.Forms.DateTimePickerFormat.Time;
      this.dateTimePickerTime.Location = new System.Drawing.Point(9, 18);
      this.dateTimePickerTime.Name = "dateTimePickerTime";
      this.dateTimePickerTime.ShowUpDown = true;
      this.dateTimePickerTime.Size = new System.Drawing.Size(77, 21);
      this.dateTimePickerTime.TabIndex = 0;
      this.dateTimePickerTime.ValueChanged += new System.EventHandler(this.dateTimePickerTime_ValueChanged);
      // 
      // groupBoxDate
      // 
      this.groupBoxDate.Controls.Add(this.monthCalendar);
      this.groupBoxDate.Location = new System.Drawing.Point(3, 57);
      this.groupBoxDate.Name = "groupBoxDate";
      this.groupBoxDate.Padding = new System.Windows.Forms.Padding(4, 3, 3, 3);
      this.groupBoxDate.Size = new System.Drawing.Size(367, 322);
      this.groupBoxDate.TabIndex = 0;
      this.groupBoxDate.TabStop = false;
      this.groupBoxDate.Text = "Date";
      this.groupBoxDate.Visible = false;
      // 
      // monthCalendar
      // 
      this.monthCalendar.CalendarDimensions = new System.Drawing.Size(2, 2);
      this.monthCalendar.Dock = System.Windows.Forms.DockStyle.Fill;
      this.monthCalendar.Location = new System.Drawing.Point(4, 17);
      this.monthCalendar.MaxSelectionCount = 1;
      this.monthCalendar.MinDate = new System.DateTime(1980, 1, 1, 0, 0, 0, 0);
      this.monthCalendar.Name = "monthCalendar";
      this.monthCalendar.TabIndex = 0;
      this.monthCalendar.TitleBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(97)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      this.monthCalendar.TitleForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(178)))), ((int)(((byte)(25)))));
      this.monthCalendar.DateChanged += new System.Windows.Forms.DateRangeEventHandler(this.monthCalendar_DateChanged);
      // 
      // flowLayoutPanel
      // 
      this.flowLayoutPanel.Controls.Add(this.groupBoxDateTime);
      this.flowLayoutPanel.Controls.Add(this.groupBoxDate);
      this.flowLayoutPanel.Controls.Add(this.groupBoxTime);
      this.flowLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
      this.flowLayoutPanel.Location = new System.Drawing.Point(0, 0);
      this.flowLayoutPanel.Name = "flowLayoutPanel";
      this.flowLayoutPanel.Size = new System.Drawing.Size(379, 530);
      this.flowLayoutPanel.TabIndex = 2;
      // 
      // groupBoxDateTime
      // 
      this.groupBoxDateTime.Controls.Add(this.dateTimePickerDateTimeDate);
      this.groupBoxDateTime.Controls.Add(this.dateTimePickerDateTimeTime);
      this.groupBoxDateTime.Location = new System.Drawing.Point(3, 3);
      this.groupBoxDateTime.Name = "groupBoxDateTime";
      this.groupBoxDateTime.Size = new System.Drawing.Size(368, 48);
      this.groupBoxDateTime.TabIndex = 1;
      this.groupBoxDateTime.TabStop = false;
      this.groupBoxDateTime.Text = "Date / Time";
      // 
      // dateTimePickerDateTimeDate
      // 
      this.dateTimePickerDateTimeDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
      this.dateTimePickerDateTimeDate.Location = new System.Drawing.Point(8, 18);
      this.dateTimePickerDateTimeDate.Name = "dateTimePickerDateTimeDate";
      this.dateTimePickerDateTimeDate.Size = new System.Drawing.Size(97, 21);
      this.dateTimePickerDateTimeDate.TabIndex = 1;
      this.dateTimePickerDateTimeDate.ValueChanged += new System.EventHandler(this.dateTimePickerDateTimeDate_ValueChanged);
      // 
      // dateTimePickerDateTimeTime
      // 
      this.dateTimePickerDateTimeTime.Format = System.Windows.Forms.DateTimePickerFormat.Time;
      this.dateTimePickerDateTimeTime.Location = new System.Drawing.Point(114, 18);
      this.dateTimePickerDateTimeTime.Name = "dateTimePickerDateTimeTime";
      this.dateTimePickerDateTimeTime.ShowUpDown = true;
      this.dateTimePickerDateTimeTime.Size = new System.Drawing.Size(77, 21);
      this.dateTimePickerDateTimeTime.TabIndex = 0;
      this.dateTimePickerDateTimeTime.ValueChanged += new System.EventHandler(this.dateTimePickerDateTimeTime_ValueChanged);
      // 
      // FormDateTimeSelection
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
      this.ClientSize = new System.Drawing.Size(379, 616);
      this.Name = "FormDateTimeSelection";
      ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
      this.panelHeader.ResumeLayout(false);
      this.panelHeader.PerformLayout();
      this.panelMain.ResumeLayout(false);
      this.panelUserControl.ResumeLayout(false);
      this.groupBoxTime.ResumeLayout(false);
      this.groupBoxDate.ResumeLayout(false);
      this.flowLayoutPanel.ResumeLayout(false);
      this.groupBoxDateTime.ResumeLayout(false);
      this.ResumeLayout(false);
      this.PerformLayout();

    }

    #endregion

    private System.Windows.Forms.GroupBox groupBoxTime;
    private System.Windows.Forms.DateTimePicker dateTimePickerTime;
    private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel;
    private System.Windows.Forms.GroupBox groupBoxDate;
    private System.Windows.Forms.MonthCalendar monthCalendar;
    private System.Windows.Forms.GroupBox groupBoxDateTime;
    private System.Windows.Forms.DateTimePicker dateTimePickerDateTimeTime;
    private System.Windows.Forms.DateTimePicker dateTimePickerDateTimeDate;
  }
}

namespace Torvozo.CashDeskPresentationLayer
{
    partial class FormDataCarrierApplication
    {
        private System.ComponentModel.IContainer components = null;

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormDataCarrierApplication));
            this.labelMessage = new System.Windows.Forms.Label();
            this.dateTimePickerEndDate = new System.Windows.Forms.DateTimePicker();
            this.textBoxMessage = new System.Windows.Forms.TextBox();
            this.dateTimePickerStartDate = new System.Windows.Forms.DateTimePicker();
            this.labelEndDate = new System.Windows.Forms.Label();
            this.labelStartDate = new System.Windows.Forms.Label();
            this.panelTextBox = new System.Windows.Forms.Panel();
            this.panelOneToOne = new System.Windows.Forms.Panel();
            this.oneToOneMessage = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.lblList = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
            this.panelHeader.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.panelUserControl.SuspendLayout();
            this.panelTextBox.SuspendLayout();
            this.panelOneToOne.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelHeader
            // 
            this.panelHeader.Size = new System.Drawing.Size(592, 26);
            this.panelHeader.TabIndex = 0;
            // 
            // panelMain
            // 
            this.panelMain.Size = new System.Drawing.Size(592, 301);
            // 
            // labelGlossaryDefinition
            // 
            this.labelGlossaryDefinition.Location = new System.Drawing.Point(48, 308);
            this.labelGlossaryDefinition.Size = new System.Drawing.Size(366, 52);
            // 
            // pictureBoxObjectImage
            // 
            this.pictureBoxObjectImage.Location = new System.Drawing.Point(8, 318);
            // 
            // panelUserControl
            // 
            this.panelUserControl.Controls.Add(this.panelOneToOne);
            this.panelUserControl.Controls.Add(this.panelTextBox);
            this.panelUserControl.Controls.Add(this.dateTimePickerEndDate);
            this.panelUserControl.Controls.Add(this.dateTimePickerStartDate);
            this.panelUserControl.Controls.Add(this.labelEndDate);
            this.panelUserControl.Controls.Add(this.labelStartDate);
            // 
            // labelMessage
            // 
            this.labelMessage.AutoSize = true;
            this.labelMessage.Location = new System.Drawing.Point(10, 7);
            this.labelMessage.Name = "labelMessage";
            this.labelMessage.Size = new System.Drawing.Size(94, 13);
            this.labelMessage.TabIndex = 4;
            this.labelMessage.Text = "Blocking Message:";
            // 
            // dateTimePickerEndDate
            // 
            this.dateTimePickerEndDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dateTimePickerEndDate.Location = new System.Drawing.Point(161, 31);
            this.dateTimePickerEndDate.Name = "dateTimePickerEndDate";
            this.dateTimePickerEndDate.Size = new System.Drawing.Size(137, 21);
            this.dateTimePickerEndDate.TabIndex = 3;
            this.dateTimePickerEndDate.ValueChanged += new System.EventHandler(this.dateTimePickerEndDate_ValueChanged);
            // 
            // textBoxMessage
            // 
            this.textBoxMessage.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxMessage.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.textBoxMessage.Location = new System.Drawing.Point(161, 3);
            this.textBoxMessage.Name = "textBoxMessage";
            this.textBoxMessage.Size = new System.Drawing.Size(408, 21);
            this.textBoxMessage.TabIndex = 5;
            this.textBoxMessage.TextChanged += new System.EventHandler(this.textBoxMessage_TextChanged);
            // 
            // dateTimePickerStartDate
            // 
            this.dateTimePickerStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dateTimePickerStartDate.Location = new System.Drawing.Point(161, 5);
            this.dateTimePickerStartDate.Name = "dateTimePickerStartDate";
            this.dateTimePickerStartDate.Size = new System.Drawing.Size(137, 21);
            this.dateTimePickerStartDate.TabIndex = 1;
            this.dateTimePickerStartDate.ValueChanged += new System.EventHandler(this.dateTimePickerStartDate_ValueChanged);
            // 
            // labelEndDate
            // 
            this.labelEndDate.AutoSize = true;
            this.labelEndDate.Location = new System.Drawing.Point(10, 35);
            this.labelEndDate.Name = "labelEndDate";
            this.labelEndDate.Size = new System.Drawing.Size(96, 13);
            this.labelEndDate.TabIndex = 2;
            this.labelEndDate.Text = "Blocking End Date:";
            // 
            // labelStartDate
            // 
            this.labelStartDate.AutoSize = true;
            this.labelStartDate.Location = new System.Drawing.Point(10, 9);
            this.labelStartDate.Name = "labelStartDate";
            this.labelStartDate.Size = new System.Drawing.Size(102, 13);
            this.labelStartDate.TabIndex = 0;
            this.labelStartDate.Text = "Blocking Start Date:";
            // 
            // panelTextBox
            // 
            this.panelTextBox.Controls.Add(this.textBoxMessage);
            this.panelTextBox.Controls.Add(this.labelMessage);
            this.panelTextBox.Location = new System.Drawing.Point(0, 56);
            this.panelTextBox.Name = "panelTextBox";
            this.panelTextBox.Size = new System.Drawing.Size(587, 30);
            this.panelTextBox.TabIndex = 6;
            // 
            // panelOneToOne
            // 
            this.panelOneToOne.Controls.Add(this.oneToOneMessage);
            this.panelOneToOne.Controls.Add(this.lblList);
            this.panelOneToOne.Location = new System.Drawing.Point(0, 86);
            this.panelOneToOne.Name = "panelOneToOne";
            this.panelOneToOne.Size = new System.Drawing.Size(584, 34);
            this.panelOneToOne.TabIndex = 7;
            // 
            // oneToOneMessage
            // 
            this.oneToOneMessage.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOneMessage.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneMessage.ButtonBrowseImage")));
            this.oneToOneMessage.ButtonBrowseVisible = false;
            this.oneToOneMessage.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneMessage.ButtonEditImage")));
            this.oneToOneMessage.ButtonEditVisible = false;
            this.oneToOneMessage.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOneMessage.Location = new System.Drawing.Point(161, 5);
            this.oneToOneMessage.Name = "oneToOneMessage";
            this.oneToOneMessage.SelectedObject = null;
            this.oneToOneMessage.Size = new System.Drawing.Size(408, 21);
            this.oneToOneMessage.Sorted = false;
            this.oneToOneMessage.TabIndex = 2;
            this.oneToOneMessage.WithNullObject = false;
            this.oneToOneMessage.SelectedObjectChanged += new System.EventHandler(this.oneToOneMessage_SelectedObjectChanged);
            // 
            // lblList
            // 
            this.lblList.AutoSize = true;
            this.lblList.Location = new System.Drawing.Point(10, 6);
            this.lblList.Name = "lblList";
            this.lblList.Size = new System.Drawing.Size(94, 13);
            this.lblList.TabIndex = 0;
            this.lblList.Text = "Blocking Message:";
            // 
            // FormDataCarrierApplication
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(592, 366);
            this.Name = "FormDataCarrierApplication";
            this.Text = "FormDataCarrierApplication";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
            this.panelHeader.ResumeLayout(false);
            this.panelHeader.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.panelUserControl.ResumeLayout(false);
            this.panelUserControl.PerformLayout();
            this.panelTextBox.ResumeLayout(false);
            this.panelTextBox.PerformLayout();
            this.panelOneToOne.ResumeLayout(false);
            this.panelOneToOne.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.Label labelMessage;
        private System.Windows.Forms.DateTimePicker dateTimePickerEndDate;
        private System.Windows.Forms.TextBox textBoxMessage;
        private System.Windows.Forms.DateTimePicker dateTimePickerStartDate;
        private System.Windows.Forms.Label labelEndDate;
        private System.Windows.Forms.Label labelStartDate;
        private System.Windows.Forms.Panel panelOneToOne;
        private System.Windows.Forms.Label lblList;
        private System.Windows.Forms.Panel panelTextBox;
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneMessage;
    }
}

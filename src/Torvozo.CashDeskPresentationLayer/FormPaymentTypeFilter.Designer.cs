namespace Torvozo.CashDeskPresentationLayer {
  partial class FormPaymentTypeFilter {
    private System.ComponentModel.IContainer components;
    private System.Windows.Forms.CheckBox checkBoxIndifferent;
    private TorvoZo.Windows.Forms.NumericBox numericBoxAmount;
    private System.Windows.Forms.Label labelAmountValue;
    private System.Windows.Forms.Label labelValue;
    private System.Windows.Forms.Label labelAttribute;
    private System.Windows.Forms.Label labelAmount;
    private System.Windows.Forms.Label labelPaymentType;
    private TorvoZo.Windows.Forms.OneToOneRelation oneToOneAttributeValue;
    private TorvoZo.Windows.Forms.OneToOneRelation oneToOneAttribute;
    private TorvoZo.Windows.Forms.OneToOneRelation oneToOnePaymentType;

    private void InitializeComponent() {
      this.checkBoxIndifferent = new System.Windows.Forms.CheckBox();
      this.numericBoxAmount = new TorvoZo.Windows.Forms.NumericBox();
      this.labelAmountValue = new System.Windows.Forms.Label();
      this.labelValue = new System.Windows.Forms.Label();
      this.labelAttribute = new System.Windows.Forms.Label();
      this.labelAmount = new System.Windows.Forms.Label();
      this.labelPaymentType = new System.Windows.Forms.Label();
      this.oneToOnePaymentType = new TorvoZo.Windows.Forms.OneToOneRelation();
      this.oneToOneAttribute = new TorvoZo.Windows.Forms.OneToOneRelation();
      this.oneToOneAttributeValue = new TorvoZo.Windows.Forms.OneToOneRelation();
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
      this.panelUserControl.Controls.Add(this.oneToOneAttributeValue);
      this.panelUserControl.Controls.Add(this.oneToOneAttribute);
      this.panelUserControl.Controls.Add(this.oneToOnePaymentType);
      this.panelUserControl.Controls.Add(this.checkBoxIndifferent);
      this.panelUserControl.Controls.Add(this.numericBoxAmount);
      this.panelUserControl.Controls.Add(this.labelAmountValue);
      this.panelUserControl.Controls.Add(this.labelValue);
      this.panelUserControl.Controls.Add(this.labelAttribute);
      this.panelUserControl.Controls.Add(this.labelAmount);
      this.panelUserControl.Controls.Add(this.labelPaymentType);
      // 
      // checkBoxIndifferent
      // 
      this.checkBoxIndifferent.AutoSize = true;
      this.checkBoxIndifferent.Location = new System.Drawing.Point(205, 33);
      this.checkBoxIndifferent.Name = "checkBoxIndifferent";
      this.checkBoxIndifferent.Size = new System.Drawing.Size(78, 17);
      this.checkBoxIndifferent.TabIndex = 3;
      this.checkBoxIndifferent.Text = "Indifferent";
      this.checkBoxIndifferent.UseVisualStyleBackColor = true;
      this.checkBoxIndifferent.CheckedChanged += new System.EventHandler(this.checkBoxIndifferent_CheckedChanged);
      // 
      // numericBoxAmount
      // 
      this.numericBoxAmount.AllowDecimalSeparator = true;
      this.numericBoxAmount.AllowNegativeSign = true;
      this.numericBoxAmount.Location = new System.Drawing.Point(329, 31);
      this.numericBoxAmount.Name = "numericBoxAmount";
      this.numericBoxAmount.Size = new System.Drawing.Size(147, 21);
      this.numericBoxAmount.TabIndex = 4;
      this.numericBoxAmount.Text = "0";
      this.numericBoxAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
      this.numericBoxAmount.Value = 0D;
      this.numericBoxAmount.ValueChanged += new System.EventHandler(this.numericBoxAmount_ValueChanged);
      // 
      // labelAmountValue
      // 
      this.labelAmountValue.AutoSize = true;
      this.labelAmountValue.Location = new System.Drawing.Point(481, 35);
      this.labelAmountValue.Name = "labelAmountValue";
      this.labelAmountValue.Size = new System.Drawing.Size(53, 13);
      this.labelAmountValue.TabIndex = 5;
      this.labelAmountValue.Text = "-> 0,00 €";
      // 
      // labelValue
      // 
      this.labelValue.AutoSize = true;
      this.labelValue.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.labelValue.Location = new System.Drawing.Point(7, 85);
      this.labelValue.Name = "labelValue";
      this.labelValue.Size = new System.Drawing.Size(37, 13);
      this.labelValue.TabIndex = 8;
      this.labelValue.Text = "Value:";
      // 
      // labelAttribute
      // 
      this.labelAttribute.AutoSize = true;
      this.labelAttribute.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.labelAttribute.Location = new System.Drawing.Point(7, 60);
      this.labelAttribute.Name = "labelAttribute";
      this.labelAttribute.Size = new System.Drawing.Size(54, 13);
      this.labelAttribute.TabIndex = 6;
      this.labelAttribute.Text = "Attribute:";
      // 
      // labelAmount
      // 
      this.labelAmount.AutoSize = true;
      this.labelAmount.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.labelAmount.Location = new System.Drawing.Point(7, 35);
      this.labelAmount.Name = "labelAmount";
      this.labelAmount.Size = new System.Drawing.Size(48, 13);
      this.labelAmount.TabIndex = 2;
      this.labelAmount.Text = "Amount:";
      // 
      // labelPaymentType
      // 
      this.labelPaymentType.AutoSize = true;
      this.labelPaymentType.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.labelPaymentType.Location = new System.Drawing.Point(7, 10);
      this.labelPaymentType.Name = "labelPaymentType";
      this.labelPaymentType.Size = new System.Drawing.Size(80, 13);
      this.labelPaymentType.TabIndex = 0;
      this.labelPaymentType.Text = "Payment Type:";
      // 
      // oneToOnePaymentType
      // 
      this.oneToOnePaymentType.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
        | System.Windows.Forms.AnchorStyles.Right)));
      this.oneToOnePaymentType.ButtonBrowseVisible = false;
      this.oneToOnePaymentType.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.oneToOnePaymentType.Location = new System.Drawing.Point(204, 6);
      this.oneToOnePaymentType.Name = "oneToOnePaymentType";
      this.oneToOnePaymentType.SelectedObject = null;
      this.oneToOnePaymentType.Size = new System.Drawing.Size(375, 21);
      this.oneToOnePaymentType.Sorted = false;
      this.oneToOnePaymentType.TabIndex = 1;
      this.oneToOnePaymentType.WithNullObject = false;
      this.oneToOnePaymentType.SelectedObjectChanged += new System.EventHandler(this.oneToOnePaymentType_SelectedObjectChanged);
      // 
      // oneToOneAttribute
      // 
      this.oneToOneAttribute.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
        | System.Windows.Forms.AnchorStyles.Right)));
      this.oneToOneAttribute.ButtonBrowseVisible = false;
      this.oneToOneAttribute.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.oneToOneAttribute.Location = new System.Drawing.Point(205, 56);
      this.oneToOneAttribute.Name = "oneToOneAttribute";
      this.oneToOneAttribute.SelectedObject = null;
      this.oneToOneAttribute.Size = new System.Drawing.Size(375, 21);
      this.oneToOneAttribute.Sorted = false;
      this.oneToOneAttribute.TabIndex = 7;
      this.oneToOneAttribute.WithNullObject = false;
      this.oneToOneAttribute.SelectedObjectChanged += new System.EventHandler(this.oneToOneAttribute_SelectedObjectChanged);
      // 
      // oneToOneAttributeValue
      // 
      this.oneToOneAttributeValue.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
        | System.Windows.Forms.AnchorStyles.Right)));
      this.oneToOneAttributeValue.ButtonBrowseVisible = false;
      this.oneToOneAttributeValue.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.oneToOneAttributeValue.Location = new System.Drawing.Point(205, 81);
      this.oneToOneAttributeValue.Name = "oneToOneAttributeValue";
      this.oneToOneAttributeValue.SelectedObject = null;
      this.oneToOneAttributeValue.Size = new System.Drawing.Size(375, 21);
      this.oneToOneAttributeValue.Sorted = false;
      this.oneToOneAttributeValue.TabIndex = 9;
      this.oneToOneAttributeValue.WithNullObject = false;
      this.oneToOneAttributeValue.SelectedObjectChanged += new System.EventHandler(this.oneToOneAttributeValue_SelectedObjectChanged);
      // 
      // FormPaymentTypeFilter
      // 
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
      this.ClientSize = new System.Drawing.Size(592, 366);
      this.Name = "FormPaymentTypeFilter";
      this.Text = "FormPaymentTypeFilter";
      ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
      this.panelHeader.ResumeLayout(false);
      this.panelHeader.PerformLayout();
      this.panelMain.ResumeLayout(false);
      this.panelUserControl.ResumeLayout(false);
      this.panelUserControl.PerformLayout();
      this.ResumeLayout(false);
      this.PerformLayout();
    }
  }
}

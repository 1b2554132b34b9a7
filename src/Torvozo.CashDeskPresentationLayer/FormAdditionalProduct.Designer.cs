namespace Torvozo.CashDeskPresentationLayer
{
	partial class FormAdditionalProduct
	{
		private System.ComponentModel.IContainer components;

		#region Windows Form Designer generated code

		private void InitializeComponent()
		{
			this.labelQuantity = new System.Windows.Forms.Label();
			this.labelAdditionalProductQuantity = new System.Windows.Forms.Label();
			this.labelUnitPrice = new System.Windows.Forms.Label();
			this.numericBoxUnitPrice = new TorvoZo.Windows.Forms.NumericBox();
			this.numericBoxQuantity = new TorvoZo.Windows.Forms.NumericBox();
			this.numericBoxAdditionalProductQuantity = new TorvoZo.Windows.Forms.NumericBox();
			this.panelQuantity = new System.Windows.Forms.Panel();
			this.panelAdditionalProductQuantity = new System.Windows.Forms.Panel();
			this.panelUnitPrice = new System.Windows.Forms.Panel();
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
			this.panelHeader.SuspendLayout();
			this.panelMain.SuspendLayout();
			this.panelUserControl.SuspendLayout();
			this.panelQuantity.SuspendLayout();
			this.panelAdditionalProductQuantity.SuspendLayout();
			this.panelUnitPrice.SuspendLayout();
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
			this.panelUserControl.Controls.Add(this.panelUnitPrice);
			this.panelUserControl.Controls.Add(this.panelAdditionalProductQuantity);
			this.panelUserControl.Controls.Add(this.panelQuantity);
			// 
			// labelQuantity
			// 
			this.labelQuantity.AutoSize = true;
			this.labelQuantity.Location = new System.Drawing.Point(12, 5);
			this.labelQuantity.Name = "labelQuantity";
			this.labelQuantity.Size = new System.Drawing.Size(53, 13);
			this.labelQuantity.TabIndex = 0;
			this.labelQuantity.Text = "Quantity:";
			// 
			// labelAdditionalProductQuantity
			// 
			this.labelAdditionalProductQuantity.AutoSize = true;
			this.labelAdditionalProductQuantity.Location = new System.Drawing.Point(12, 5);
			this.labelAdditionalProductQuantity.Name = "labelAdditionalProductQuantity";
			this.labelAdditionalProductQuantity.Size = new System.Drawing.Size(137, 13);
			this.labelAdditionalProductQuantity.TabIndex = 0;
			this.labelAdditionalProductQuantity.Text = "AdditionalProductQuantity:";
			// 
			// labelUnitPrice
			// 
			this.labelUnitPrice.AutoSize = true;
			this.labelUnitPrice.Location = new System.Drawing.Point(12, 5);
			this.labelUnitPrice.Name = "labelUnitPrice";
			this.labelUnitPrice.Size = new System.Drawing.Size(53, 13);
			this.labelUnitPrice.TabIndex = 0;
			this.labelUnitPrice.Text = "UnitPrice:";
			// 
			// numericBoxUnitPrice
			// 
			this.numericBoxUnitPrice.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.numericBoxUnitPrice.Location = new System.Drawing.Point(294, 3);
			this.numericBoxUnitPrice.Name = "numericBoxUnitPrice";
			this.numericBoxUnitPrice.Size = new System.Drawing.Size(286, 21);
			this.numericBoxUnitPrice.TabIndex = 1;
			this.numericBoxUnitPrice.Text = "0";
			this.numericBoxUnitPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.numericBoxUnitPrice.Value = 0D;
			this.numericBoxUnitPrice.ValueChanged += new System.EventHandler(this.numericBoxUnitPrice_ValueChanged);
			// 
			// numericBoxQuantity
			// 
			this.numericBoxQuantity.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.numericBoxQuantity.Location = new System.Drawing.Point(294, 3);
			this.numericBoxQuantity.Name = "numericBoxQuantity";
			this.numericBoxQuantity.Size = new System.Drawing.Size(286, 21);
			this.numericBoxQuantity.TabIndex = 1;
			this.numericBoxQuantity.Text = "0";
			this.numericBoxQuantity.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.numericBoxQuantity.Value = 0D;
			this.numericBoxQuantity.ValueChanged += new System.EventHandler(this.numericBoxQuantity_ValueChanged);
			// 
			// numericBoxAdditionalProductQuantity
			// 
			this.numericBoxAdditionalProductQuantity.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.numericBoxAdditionalProductQuantity.Location = new System.Drawing.Point(294, 3);
			this.numericBoxAdditionalProductQuantity.Name = "numericBoxAdditionalProductQuantity";
			this.numericBoxAdditionalProductQuantity.Size = new System.Drawing.Size(286, 21);
			this.numericBoxAdditionalProductQuantity.TabIndex = 1;
			this.numericBoxAdditionalProductQuantity.Text = "0";
			this.numericBoxAdditionalProductQuantity.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.numericBoxAdditionalProductQuantity.Value = 0D;
			this.numericBoxAdditionalProductQuantity.ValueChanged += new System.EventHandler(this.numericBoxAdditionalProductQuantity_ValueChanged);
			// 
			// panelQuantity
			// 
			this.panelQuantity.Controls.Add(this.numericBoxQuantity);
			this.panelQuantity.Controls.Add(this.labelQuantity);
			this.panelQuantity.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelQuantity.Location = new System.Drawing.Point(0, 0);
			this.panelQuantity.Name = "panelQuantity";
			this.panelQuantity.Size = new System.Drawing.Size(592, 29);
			this.panelQuantity.TabIndex = 0;
			this.panelQuantity.TabStop = true;
			// 
			// panelAdditionalProductQuantity
			// 
			this.panelAdditionalProductQuantity.Controls.Add(this.labelAdditionalProductQuantity);
			this.panelAdditionalProductQuantity.Controls.Add(this.numericBoxAdditionalProductQuantity);
			this.panelAdditionalProductQuantity.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelAdditionalProductQuantity.Location = new System.Drawing.Point(0, 29);
			this.panelAdditionalProductQuantity.Name = "panelAdditionalProductQuantity";
			this.panelAdditionalProductQuantity.Size = new System.Drawing.Size(592, 29);
			this.panelAdditionalProductQuantity.TabIndex = 1;
			this.panelAdditionalProductQuantity.TabStop = true;
			// 
			// panelUnitPrice
			// 
			this.panelUnitPrice.Controls.Add(this.labelUnitPrice);
			this.panelUnitPrice.Controls.Add(this.numericBoxUnitPrice);
			this.panelUnitPrice.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelUnitPrice.Location = new System.Drawing.Point(0, 58);
			this.panelUnitPrice.Name = "panelUnitPrice";
			this.panelUnitPrice.Size = new System.Drawing.Size(592, 29);
			this.panelUnitPrice.TabIndex = 2;
			this.panelUnitPrice.TabStop = true;
			// 
			// FormAdditionalProduct
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.ClientSize = new System.Drawing.Size(592, 366);
			this.Name = "FormAdditionalProduct";
			this.Text = "FormAdditionalProduct";
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
			this.panelHeader.ResumeLayout(false);
			this.panelHeader.PerformLayout();
			this.panelMain.ResumeLayout(false);
			this.panelUserControl.ResumeLayout(false);
			this.panelQuantity.ResumeLayout(false);
			this.panelQuantity.PerformLayout();
			this.panelAdditionalProductQuantity.ResumeLayout(false);
			this.panelAdditionalProductQuantity.PerformLayout();
			this.panelUnitPrice.ResumeLayout(false);
			this.panelUnitPrice.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion

		private System.Windows.Forms.Label labelQuantity;
		private System.Windows.Forms.Label labelAdditionalProductQuantity;
		private TorvoZo.Windows.Forms.NumericBox numericBoxUnitPrice;
		private System.Windows.Forms.Label labelUnitPrice;
		private TorvoZo.Windows.Forms.NumericBox numericBoxAdditionalProductQuantity;
		private TorvoZo.Windows.Forms.NumericBox numericBoxQuantity;
		private System.Windows.Forms.Panel panelQuantity;
		private System.Windows.Forms.Panel panelAdditionalProductQuantity;
		private System.Windows.Forms.Panel panelUnitPrice;
	}
}

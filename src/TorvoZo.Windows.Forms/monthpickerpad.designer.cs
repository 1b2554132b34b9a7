namespace TorvoZo.Windows.Forms
{
	partial class MonthPickerPad
	{
		private System.ComponentModel.IContainer components = null;

		private NoActivationActionButton buttonJanuary;
		private NoActivationActionButton buttonFebruary;
		private NoActivationActionButton buttonMarch;
		private NoActivationActionButton buttonJune;
		private NoActivationActionButton buttonMay;
		private NoActivationActionButton buttonApril;
		private NoActivationActionButton buttonSeptember;
		private NoActivationActionButton buttonAugust;
		private NoActivationActionButton buttonJuly;
		private NoActivationActionButton buttonDecember;
		private NoActivationActionButton buttonNovember;
		private NoActivationActionButton buttonOctober;


		private void InitializeComponent()
		{
			this.buttonJanuary = new TorvoZo.Windows.Forms.NoActivationActionButton();
			this.buttonFebruary = new TorvoZo.Windows.Forms.NoActivationActionButton();
			this.buttonMarch = new TorvoZo.Windows.Forms.NoActivationActionButton();
			this.buttonJune = new TorvoZo.Windows.Forms.NoActivationActionButton();
			this.buttonMay = new TorvoZo.Windows.Forms.NoActivationActionButton();
			this.buttonApril = new TorvoZo.Windows.Forms.NoActivationActionButton();
			this.buttonSeptember = new TorvoZo.Windows.Forms.NoActivationActionButton();
			this.buttonAugust = new TorvoZo.Windows.Forms.NoActivationActionButton();
			this.buttonJuly = new TorvoZo.Windows.Forms.NoActivationActionButton();
			this.buttonDecember = new TorvoZo.Windows.Forms.NoActivationActionButton();
			this.buttonNovember = new TorvoZo.Windows.Forms.NoActivationActionButton();
			this.buttonOctober = new TorvoZo.Windows.Forms.NoActivationActionButton();
			this.SuspendLayout();
			// 
			// buttonJanuary
			// 
			this.buttonJanuary.AutoCloseDropDown = true;
			this.buttonJanuary.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
			this.buttonJanuary.Font = new System.Drawing.Font("Tahoma", 15.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.buttonJanuary.ForeColor = System.Drawing.Color.Black;
			this.buttonJanuary.Location = new System.Drawing.Point(3, 3);
			this.buttonJanuary.MinimumSize = new System.Drawing.Size(48, 48);
			this.buttonJanuary.Name = "buttonJanuary";
			this.buttonJanuary.Size = new System.Drawing.Size(96, 48);
			this.buttonJanuary.TabIndex = 47;
			this.buttonJanuary.Tag = "1";
			this.buttonJanuary.Text = "JÄN";
			this.buttonJanuary.UseVisualStyleBackColor = true;
			// 
			// buttonFebruary
			// 
			this.buttonFebruary.AutoCloseDropDown = true;
			this.buttonFebruary.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
			this.buttonFebruary.Font = new System.Drawing.Font("Tahoma", 15.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.buttonFebruary.ForeColor = System.Drawing.Color.Black;
			this.buttonFebruary.Location = new System.Drawing.Point(99, 3);
			this.buttonFebruary.MinimumSize = new System.Drawing.Size(48, 48);
			this.buttonFebruary.Name = "buttonFebruary";
			this.buttonFebruary.Size = new System.Drawing.Size(96, 48);
			this.buttonFebruary.TabIndex = 48;
			this.buttonFebruary.Tag = "2";
			this.buttonFebruary.Text = "FEB";
			this.buttonFebruary.UseVisualStyleBackColor = true;
			// 
			// buttonMarch
			// 
			this.buttonMarch.AutoCloseDropDown = true;
			this.buttonMarch.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
			this.buttonMarch.Font = new System.Drawing.Font("Tahoma", 15.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.buttonMarch.ForeColor = System.Drawing.Color.Black;
			this.buttonMarch.Location = new System.Drawing.Point(195, 3);
			this.buttonMarch.MinimumSize = new System.Drawing.Size(48, 48);
			this.buttonMarch.Name = "buttonMarch";
			this.buttonMarch.Size = new System.Drawing.Size(96, 48);
			this.buttonMarch.TabIndex = 49;
			this.buttonMarch.Tag = "3";
			this.buttonMarch.Text = "MÄR";
			this.buttonMarch.UseVisualStyleBackColor = true;
			// 
			// buttonJune
			// 
			this.buttonJune.AutoCloseDropDown = true;
			this.buttonJune.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
			this.buttonJune.Font = new System.Drawing.Font("Tahoma", 15.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.buttonJune.ForeColor = System.Drawing.Color.Black;
			this.buttonJune.Location = new System.Drawing.Point(195, 51);
			this.buttonJune.MinimumSize = new System.Drawing.Size(48, 48);
			this.buttonJune.Name = "buttonJune";
			this.buttonJune.Size = new System.Drawing.Size(96, 48);
			this.buttonJune.TabIndex = 52;
			this.buttonJune.Tag = "6";
			this.buttonJune.Text = "JUN";
			this.buttonJune.UseVisualStyleBackColor = true;
			// 
			// buttonMay
			// 
			this.buttonMay.AutoCloseDropDown = true;
			this.buttonMay.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
			this.buttonMay.Font = new System.Drawing.Font("Tahoma", 15.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.buttonMay.ForeColor = System.Drawing.Color.Black;
			this.buttonMay.Location = new System.Drawing.Point(99, 51);
			this.buttonMay.MinimumSize = new System.Drawing.Size(48, 48);
			this.buttonMay.Name = "buttonMay";
			this.buttonMay.Size = new System.Drawing.Size(96, 48);
			this.buttonMay.TabIndex = 51;
			this.buttonMay.Tag = "5";
			this.buttonMay.Text = "MAI";
			this.buttonMay.UseVisualStyleBackColor = true;
			// 
			// buttonApril
			// 
			this.buttonApril.AutoCloseDropDown = true;
			this.buttonApril.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
			this.buttonApril.Font = new System.Drawing.Font("Tahoma", 15.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.buttonApril.ForeColor = System.Drawing.Color.Black;
			this.buttonApril.Location = new System.Drawing.Point(3, 51);
			this.buttonApril.MinimumSize = new System.Drawing.Size(48, 48);
			this.buttonApril.Name = "buttonApril";
			this.buttonApril.Size = new System.Drawing.Size(96, 48);
			this.buttonApril.TabIndex = 50;
			this.buttonApril.Tag = "4";
			this.buttonApril.Text = "APR";
			this.buttonApril.UseVisualStyleBackColor = true;
			// 
			// buttonSeptember
			// 
			this.buttonSeptember.AutoCloseDropDown = true;
			this.buttonSeptember.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
			this.buttonSeptember.Font = new System.Drawing.Font("Tahoma", 15.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.buttonSeptember.ForeColor = System.Drawing.Color.Black;
			this.buttonSeptember.Location = new System.Drawing.Point(195, 99);
			this.buttonSeptember.MinimumSize = new System.Drawing.Size(48, 48);
			this.buttonSeptember.Name = "buttonSeptember";
			this.buttonSeptember.Size = new System.Drawing.Size(96, 48);
			this.buttonSeptember.TabIndex = 55;
			this.buttonSeptember.Tag = "9";
			this.buttonSeptember.Text = "SEP";
			this.buttonSeptember.UseVisualStyleBackColor = true;
			// 
			// buttonAugust
			// 
			this.buttonAugust.AutoCloseDropDown = true;
			this.buttonAugust.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
			this.buttonAugust.Font = new System.Drawing.Font("Tahoma", 15.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.buttonAugust.ForeColor = System.Drawing.Color.Black;
			this.buttonAugust.Location = new System.Drawing.Point(99, 99);
			this.buttonAugust.MinimumSize = new System.Drawing.Size(48, 48);
			this.buttonAugust.Name = "buttonAugust";
			this.buttonAugust.Size = new System.Drawing.Size(96, 48);
			this.buttonAugust.TabIndex = 54;
			this.buttonAugust.Tag = "8";
			this.buttonAugust.Text = "AUG";
			this.buttonAugust.UseVisualStyleBackColor = true;
			// 
			// buttonJuly
			// 
			this.buttonJuly.AutoCloseDropDown = true;
			this.buttonJuly.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
			this.buttonJuly.Font = new System.Drawing.Font("Tahoma", 15.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.buttonJuly.ForeColor = System.Drawing.Color.Black;
			this.buttonJuly.Location = new System.Drawing.Point(3, 99);
			this.buttonJuly.MinimumSize = new System.Drawing.Size(48, 48);
			this.buttonJuly.Name = "buttonJuly";
			this.buttonJuly.Size = new System.Drawing.Size(96, 48);
			this.buttonJuly.TabIndex = 53;
			this.buttonJuly.Tag = "7";
			this.buttonJuly.Text = "JUL";
			this.buttonJuly.UseVisualStyleBackColor = true;
			// 
			// buttonDecember
			// 
			this.buttonDecember.AutoCloseDropDown = true;
			this.buttonDecember.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
			this.buttonDecember.Font = new System.Drawing.Font("Tahoma", 15.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.buttonDecember.ForeColor = System.Drawing.Color.Black;
			this.buttonDecember.Location = new System.Drawing.Point(195, 147);
			this.buttonDecember.MinimumSize = new System.Drawing.Size(48, 48);
			this.buttonDecember.Name = "buttonDecember";
			this.buttonDecember.Size = new System.Drawing.Size(96, 48);
			this.buttonDecember.TabIndex = 58;
			this.buttonDecember.Tag = "12";
			this.buttonDecember.Text = "DEZ";
			this.buttonDecember.UseVisualStyleBackColor = true;
			// 
			// buttonNovember
			// 
			this.buttonNovember.AutoCloseDropDown = true;
			this.buttonNovember.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
			this.buttonNovember.Font = new System.Drawing.Font("Tahoma", 15.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.buttonNovember.ForeColor = System.Drawing.Color.Black;
			this.buttonNovember.Location = new System.Drawing.Point(99, 147);
			this.buttonNovember.MinimumSize = new System.Drawing.Size(48, 48);
			this.buttonNovember.Name = "buttonNovember";
			this.buttonNovember.Size = new System.Drawing.Size(96, 48);
			this.buttonNovember.TabIndex = 57;
			this.buttonNovember.Tag = "11";
			this.buttonNovember.Text = "NOV";
			this.buttonNovember.UseVisualStyleBackColor = true;
			// 
			// buttonOctober
			// 
			this.buttonOctober.AutoCloseDropDown = true;
			this.buttonOctober.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
			this.buttonOctober.Font = new System.Drawing.Font("Tahoma", 15.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.buttonOctober.ForeColor = System.Drawing.Color.Black;
			this.buttonOctober.Location = new System.Drawing.Point(3, 147);
			this.buttonOctober.MinimumSize = new System.Drawing.Size(48, 48);
			this.buttonOctober.Name = "buttonOctober";
			this.buttonOctober.Size = new System.Drawing.Size(96, 48);
			this.buttonOctober.TabIndex = 56;
			this.buttonOctober.Tag = "10";
			this.buttonOctober.Text = "OKT";
			this.buttonOctober.UseVisualStyleBackColor = true;
			// 
			// MonthPickerPad
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.BackColor = System.Drawing.Color.Transparent;
			this.Controls.Add(this.buttonDecember);
			this.Controls.Add(this.buttonNovember);
			this.Controls.Add(this.buttonOctober);
			this.Controls.Add(this.buttonSeptember);
			this.Controls.Add(this.buttonAugust);
			this.Controls.Add(this.buttonJuly);
			this.Controls.Add(this.buttonJune);
			this.Controls.Add(this.buttonMay);
			this.Controls.Add(this.buttonApril);
			this.Controls.Add(this.buttonMarch);
			this.Controls.Add(this.buttonFebruary);
			this.Controls.Add(this.buttonJanuary);
			this.Name = "MonthPickerPad";
			this.Size = new System.Drawing.Size(293, 197);
			this.ResumeLayout(false);

		}
	}
}

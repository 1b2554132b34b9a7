namespace TorvoZo.Windows.Forms
{
	partial class GridPad
	{
		private System.ComponentModel.IContainer components;

		#region Component Designer generated code

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GridPad));
			this.buttonScrollUp = new NoActivationActionButton();
			this.buttonScrollDown = new NoActivationActionButton();
			this.timerClick = new System.Windows.Forms.Timer(this.components);
			this.buttonToggleRow = new NoActivationActionButton();
			this.buttonScrollLeft = new NoActivationActionButton();
			this.buttonScrollRight = new NoActivationActionButton();
			this.SuspendLayout();
			// 
			// buttonScrollUp
			// 
			this.buttonScrollUp.AutoCloseDropDown = true;
			this.buttonScrollUp.BackColor = System.Drawing.Color.FromArgb(96, 106, 116);
			this.buttonScrollUp.ForeColor = System.Drawing.Color.Black;
			this.buttonScrollUp.Image = ((System.Drawing.Image)(resources.GetObject("buttonScrollUp.Image")));
			this.buttonScrollUp.Location = new System.Drawing.Point(0, 0);
			this.buttonScrollUp.MinimumSize = new System.Drawing.Size(48, 48);
			this.buttonScrollUp.Name = "buttonScrollUp";
			this.buttonScrollUp.Size = new System.Drawing.Size(48, 48);
			this.buttonScrollUp.TabIndex = 93;
			this.buttonScrollUp.UseVisualStyleBackColor = true;
			// 
			// buttonScrollDown
			// 
			this.buttonScrollDown.AutoCloseDropDown = true;
			this.buttonScrollDown.BackColor = System.Drawing.Color.FromArgb(96, 106, 116);
			this.buttonScrollDown.ForeColor = System.Drawing.Color.Black;
			this.buttonScrollDown.Image = ((System.Drawing.Image)(resources.GetObject("buttonScrollDown.Image")));
			this.buttonScrollDown.Location = new System.Drawing.Point(0, 48);
			this.buttonScrollDown.MinimumSize = new System.Drawing.Size(48, 48);
			this.buttonScrollDown.Name = "buttonScrollDown";
			this.buttonScrollDown.Size = new System.Drawing.Size(48, 48);
			this.buttonScrollDown.TabIndex = 92;
			this.buttonScrollDown.UseVisualStyleBackColor = true;
			// 
			// timerClick
			// 
			this.timerClick.Interval = 300;
			// 
			// buttonToggleRow
			// 
			this.buttonToggleRow.AutoCloseDropDown = true;
			this.buttonToggleRow.BackColor = System.Drawing.Color.FromArgb(96, 106, 116);
			this.buttonToggleRow.ForeColor = System.Drawing.Color.Black;
			this.buttonToggleRow.Location = new System.Drawing.Point(0, 192);
			this.buttonToggleRow.MinimumSize = new System.Drawing.Size(48, 48);
			this.buttonToggleRow.Name = "buttonToggleRow";
			this.buttonToggleRow.Size = new System.Drawing.Size(48, 48);
			this.buttonToggleRow.TabIndex = 101;
			this.buttonToggleRow.UseVisualStyleBackColor = true;
			// 
			// buttonScrollLeft
			// 
			this.buttonScrollLeft.AutoCloseDropDown = true;
			this.buttonScrollLeft.BackColor = System.Drawing.Color.FromArgb(96, 106, 116);
			this.buttonScrollLeft.ForeColor = System.Drawing.Color.Black;
			this.buttonScrollLeft.Image = ((System.Drawing.Image)(resources.GetObject("buttonScrollLeft.Image")));
			this.buttonScrollLeft.Location = new System.Drawing.Point(0, 144);
			this.buttonScrollLeft.MinimumSize = new System.Drawing.Size(48, 48);
			this.buttonScrollLeft.Name = "buttonScrollLeft";
			this.buttonScrollLeft.Size = new System.Drawing.Size(48, 48);
			this.buttonScrollLeft.TabIndex = 103;
			this.buttonScrollLeft.UseVisualStyleBackColor = true;
			// 
			// buttonScrollRight
			// 
			this.buttonScrollRight.AutoCloseDropDown = true;
			this.buttonScrollRight.BackColor = System.Drawing.Color.FromArgb(96, 106, 116);
			this.buttonScrollRight.ForeColor = System.Drawing.Color.Black;
			this.buttonScrollRight.Image = ((System.Drawing.Image)(resources.GetObject("buttonScrollRight.Image")));
			this.buttonScrollRight.Location = new System.Drawing.Point(0, 96);
			this.buttonScrollRight.MinimumSize = new System.Drawing.Size(48, 48);
			this.buttonScrollRight.Name = "buttonScrollRight";
			this.buttonScrollRight.Size = new System.Drawing.Size(48, 48);
			this.buttonScrollRight.TabIndex = 102;
			this.buttonScrollRight.UseVisualStyleBackColor = true;
			// 
			// GridPad
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.Controls.Add(this.buttonToggleRow);
			this.Controls.Add(this.buttonScrollLeft);
			this.Controls.Add(this.buttonScrollRight);
			this.Controls.Add(this.buttonScrollDown);
			this.Controls.Add(this.buttonScrollUp);
			this.Name = "GridPad";
			this.Size = new System.Drawing.Size(48, 240);
			this.ResumeLayout(false);
		}

		#endregion

		private NoActivationActionButton buttonScrollUp;
		private NoActivationActionButton buttonScrollDown;
		private NoActivationActionButton buttonToggleRow;
		private System.Windows.Forms.Timer timerClick;
		private NoActivationActionButton buttonScrollLeft;
		private NoActivationActionButton buttonScrollRight;
	}
}

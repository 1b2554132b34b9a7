namespace Torvozo.CashDeskPresentationLayer
{
	using System.Diagnostics;
	using System.Windows.Forms;
	using PresentationLayer;
	using System;

	partial class FormTraceConfiguration
	{
		#region Fields

		private System.ComponentModel.IContainer components;
		private Label labelTraceLevel;
		private ComboBox comboBoxTraceLevel;
		
		#endregion

		#region Windows.Forms controls designer code
		
		private void InitializeComponent()
		{
			this.labelTraceLevel = new System.Windows.Forms.Label();
			this.comboBoxTraceLevel = new System.Windows.Forms.ComboBox();
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
			this.panelHeader.SuspendLayout();
			this.panelMain.SuspendLayout();
			this.panelUserControl.SuspendLayout();
			this.SuspendLayout();
			// 
			// labelGlossaryDefinition
			// 
			this.labelGlossaryDefinition.Location = new System.Drawing.Point(54, 410);
			this.labelGlossaryDefinition.Size = new System.Drawing.Size(260, 52);
			// 
			// pictureBoxObjectImage
			// 
			this.pictureBoxObjectImage.Location = new System.Drawing.Point(8, 417);
			// 
			// panelHeader
			// 
			this.panelHeader.Size = new System.Drawing.Size(492, 26);
			this.panelHeader.TabIndex = 0;
			// 
			// panelMain
			// 
			this.panelMain.Size = new System.Drawing.Size(492, 406);
			// 
			// panelUserControl
			// 
			this.panelUserControl.Controls.Add(this.comboBoxTraceLevel);
			this.panelUserControl.Controls.Add(this.labelTraceLevel);
			this.panelUserControl.Size = new System.Drawing.Size(492, 380);
			// 
			// labelTraceLevel
			// 
			this.labelTraceLevel.AutoSize = true;
			this.labelTraceLevel.Location = new System.Drawing.Point(12, 9);
			this.labelTraceLevel.Name = "labelTraceLevel";
			this.labelTraceLevel.Size = new System.Drawing.Size(63, 13);
			this.labelTraceLevel.TabIndex = 0;
			this.labelTraceLevel.Text = "Trace level:";
			// 
			// comboBoxTraceLevel
			// 
			this.comboBoxTraceLevel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.comboBoxTraceLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxTraceLevel.FormattingEnabled = true;
			this.comboBoxTraceLevel.Location = new System.Drawing.Point(179, 6);
			this.comboBoxTraceLevel.Name = "comboBoxTraceLevel";
			this.comboBoxTraceLevel.Size = new System.Drawing.Size(301, 21);
			this.comboBoxTraceLevel.TabIndex = 1;
			this.comboBoxTraceLevel.Format += new System.Windows.Forms.ListControlConvertEventHandler(this.comboBoxTraceLevel_Format);
			this.comboBoxTraceLevel.SelectedValueChanged += new System.EventHandler(this.comboBoxTraceLevel_SelectedValueChanged);
			// 
			// FormTraceConfiguration
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.ClientSize = new System.Drawing.Size(492, 466);
			this.Name = "FormTraceConfiguration";
			this.Text = "FormTraceConfiguration";
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
			this.panelHeader.ResumeLayout(false);
			this.panelHeader.PerformLayout();
			this.panelMain.ResumeLayout(false);
			this.panelUserControl.ResumeLayout(false);
			this.panelUserControl.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		
		#endregion
	}
}

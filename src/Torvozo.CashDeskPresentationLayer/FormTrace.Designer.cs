namespace Torvozo.CashDeskPresentationLayer
{
	using System.Windows.Forms;

	partial class FormTrace
	{
		#region Fields

		private System.ComponentModel.IContainer components;
		private ToolStrip toolStripReportActions;
		private ToolStripButton toolStripButtonShowInExternal;
		private ToolStripButton toolStripButtonMailTo;
		private WebBrowser webBrowser;
		private TextBox textBoxTraceData;
		private ToolStripButton toolStripButtonClear;
		
		#endregion

		#region Windows.Forms controls designer code
		
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormTrace));
			this.toolStripReportActions = new System.Windows.Forms.ToolStrip();
			this.toolStripButtonShowInExternal = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonClear = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonMailTo = new System.Windows.Forms.ToolStripButton();
			this.webBrowser = new System.Windows.Forms.WebBrowser();
			this.textBoxTraceData = new System.Windows.Forms.TextBox();
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
			this.panelHeader.SuspendLayout();
			this.panelMain.SuspendLayout();
			this.panelUserControl.SuspendLayout();
			this.toolStripReportActions.SuspendLayout();
			this.SuspendLayout();
			// 
			// labelGlossaryDefinition
			// 
			this.labelGlossaryDefinition.Location = new System.Drawing.Point(54, 358);
			this.labelGlossaryDefinition.Size = new System.Drawing.Size(407, 52);
			// 
			// pictureBoxObjectImage
			// 
			this.pictureBoxObjectImage.Location = new System.Drawing.Point(8, 365);
			// 
			// panelHeader
			// 
			this.panelHeader.Size = new System.Drawing.Size(639, 26);
			// 
			// panelMain
			// 
			this.panelMain.Size = new System.Drawing.Size(639, 354);
			// 
			// panelUserControl
			// 
			this.panelUserControl.Controls.Add(this.textBoxTraceData);
			this.panelUserControl.Controls.Add(this.webBrowser);
			this.panelUserControl.Controls.Add(this.toolStripReportActions);
			this.panelUserControl.Size = new System.Drawing.Size(639, 328);
			// 
			// toolStripReportActions
			// 
			this.toolStripReportActions.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.toolStripReportActions.AutoSize = false;
			this.toolStripReportActions.BackColor = System.Drawing.Color.Transparent;
			this.toolStripReportActions.Dock = System.Windows.Forms.DockStyle.None;
			this.toolStripReportActions.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
			this.toolStripReportActions.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.toolStripButtonShowInExternal,
			this.toolStripButtonClear,
			this.toolStripButtonMailTo});
			this.toolStripReportActions.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow;
			this.toolStripReportActions.Location = new System.Drawing.Point(589, 3);
			this.toolStripReportActions.Name = "toolStripReportActions";
			this.toolStripReportActions.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
			this.toolStripReportActions.Size = new System.Drawing.Size(50, 344);
			this.toolStripReportActions.Stretch = true;
			this.toolStripReportActions.TabIndex = 9;
			// 
			// toolStripButtonShowInExternal
			// 
			this.toolStripButtonShowInExternal.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStripButtonShowInExternal.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButtonShowInExternal.Image")));
			this.toolStripButtonShowInExternal.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.toolStripButtonShowInExternal.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
			this.toolStripButtonShowInExternal.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.toolStripButtonShowInExternal.Name = "toolStripButtonShowInExternal";
			this.toolStripButtonShowInExternal.Size = new System.Drawing.Size(48, 36);
			this.toolStripButtonShowInExternal.ToolTipText = "Export";
			this.toolStripButtonShowInExternal.Click += new System.EventHandler(this.toolStripButtonShowInExternal_Click);
			// 
			// toolStripButtonClear
			// 
			this.toolStripButtonClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStripButtonClear.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButtonClear.Image")));
			this.toolStripButtonClear.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.toolStripButtonClear.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
			this.toolStripButtonClear.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.toolStripButtonClear.Name = "toolStripButtonClear";
			this.toolStripButtonClear.Size = new System.Drawing.Size(48, 36);
			this.toolStripButtonClear.ToolTipText = "Fit to Page Width";
			this.toolStripButtonClear.Click += new System.EventHandler(this.toolStripButtonClear_Click);
			// 
			// toolStripButtonMailTo
			// 
			this.toolStripButtonMailTo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStripButtonMailTo.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButtonMailTo.Image")));
			this.toolStripButtonMailTo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.toolStripButtonMailTo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
			this.toolStripButtonMailTo.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.toolStripButtonMailTo.Name = "toolStripButtonMailTo";
			this.toolStripButtonMailTo.Size = new System.Drawing.Size(48, 36);
			this.toolStripButtonMailTo.ToolTipText = "Fit to Page Width";
			this.toolStripButtonMailTo.Click += new System.EventHandler(this.toolStripButtonMailTo_Click);
			// 
			// webBrowser
			// 
			this.webBrowser.AllowNavigation = false;
			this.webBrowser.AllowWebBrowserDrop = false;
			this.webBrowser.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
			| System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.webBrowser.CausesValidation = false;
			this.webBrowser.Location = new System.Drawing.Point(2, 2);
			this.webBrowser.MinimumSize = new System.Drawing.Size(20, 20);
			this.webBrowser.Name = "webBrowser";
			this.webBrowser.Size = new System.Drawing.Size(579, 323);
			this.webBrowser.TabIndex = 10;
			this.webBrowser.WebBrowserShortcutsEnabled = false;
			// 
			// textBoxTraceData
			// 
			this.textBoxTraceData.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
			| System.Windows.Forms.AnchorStyles.Left)
			| System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxTraceData.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.textBoxTraceData.Location = new System.Drawing.Point(2, 2);
			this.textBoxTraceData.Multiline = true;
			this.textBoxTraceData.Name = "textBoxTraceData";
			this.textBoxTraceData.ReadOnly = true;
			this.textBoxTraceData.ScrollBars = System.Windows.Forms.ScrollBars.Both;
			this.textBoxTraceData.Size = new System.Drawing.Size(579, 323);
			this.textBoxTraceData.TabIndex = 11;
			// 
			// FormTrace
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.ClientSize = new System.Drawing.Size(639, 414);
			this.Name = "FormTrace";
			this.Text = "FormTrace";
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
			this.panelHeader.ResumeLayout(false);
			this.panelHeader.PerformLayout();
			this.panelMain.ResumeLayout(false);
			this.panelUserControl.ResumeLayout(false);
			this.panelUserControl.PerformLayout();
			this.toolStripReportActions.ResumeLayout(false);
			this.toolStripReportActions.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		
		#endregion
	}
}

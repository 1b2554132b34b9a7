namespace Torvozo.CashDeskPresentationLayer
{
    partial class FormReports
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            this.controlReportViewer = new TorvoZo.Windows.Forms.ReportViewerControl();
            this.panelActionPad = new TorvoZo.Windows.Forms.ActionPadPanel();
            this.actionPad = new TorvoZo.Windows.Forms.ActionPad();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
            this.panelHeader.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.panelUserControl.SuspendLayout();
            this.panelActionPad.SuspendLayout();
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
            // labelGlossaryDefinition
            // 
            this.labelGlossaryDefinition.Location = new System.Drawing.Point(48, 307);
            this.labelGlossaryDefinition.Size = new System.Drawing.Size(366, 52);
            // 
            // pictureBoxObjectImage
            // 
            this.pictureBoxObjectImage.Location = new System.Drawing.Point(8, 317);
            // 
            // buttonClose
            // 
            this.buttonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            // 
            // panelUserControl
            // 
            this.panelUserControl.Controls.Add(this.panelActionPad);
            this.panelUserControl.Controls.Add(this.controlReportViewer);
            // 
            // controlReportViewer
            // 
            this.controlReportViewer.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.controlReportViewer.Cursor = System.Windows.Forms.Cursors.Default;
            this.controlReportViewer.Location = new System.Drawing.Point(3, 5);
            this.controlReportViewer.Name = "controlReportViewer";
            this.controlReportViewer.ReportDocument = null;
            this.controlReportViewer.Size = new System.Drawing.Size(578, 108);
            this.controlReportViewer.TabIndex = 1;
            // 
            // panelActionPad
            // 
            this.panelActionPad.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.panelActionPad.AutoSize = true;
            this.panelActionPad.BackColor = System.Drawing.Color.Transparent;
            this.panelActionPad.Controls.Add(this.actionPad);
            this.panelActionPad.Font = new System.Drawing.Font("Tahoma", 8.25F);
            this.panelActionPad.Location = new System.Drawing.Point(3, 119);
            this.panelActionPad.Name = "panelActionPad";
            this.panelActionPad.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.panelActionPad.ShadeGroups = false;
            this.panelActionPad.Size = new System.Drawing.Size(586, 152);
            this.panelActionPad.SmartResize = false;
            this.panelActionPad.TabIndex = 24;
            // 
            // actionPad
            // 
            this.actionPad.AutoSize = true;
            this.actionPad.BackColor = System.Drawing.Color.Transparent;
            this.actionPad.CutHorizontal = 15;
            this.actionPad.CutVertical = 15;
            this.actionPad.Dock = System.Windows.Forms.DockStyle.Fill;
            this.actionPad.FileName = "";
            this.actionPad.Font = new System.Drawing.Font("Tahoma", 8.25F);
            this.actionPad.Location = new System.Drawing.Point(0, 0);
            this.actionPad.Margin = 8;
            this.actionPad.Name = "actionPad";
            this.actionPad.Size = new System.Drawing.Size(586, 152);
            this.actionPad.TabIndex = 0;
            // 
            // FormReports
            // 
            this.AcceptButton = this.buttonClose;
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.CancelButton = this.buttonClose;
            this.ClientSize = new System.Drawing.Size(592, 366);
            this.Name = "FormReports";
            this.Text = "FormReports";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
            this.panelHeader.ResumeLayout(false);
            this.panelHeader.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.panelUserControl.ResumeLayout(false);
            this.panelUserControl.PerformLayout();
            this.panelActionPad.ResumeLayout(false);
            this.panelActionPad.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private TorvoZo.Windows.Forms.ReportViewerControl controlReportViewer;
        private TorvoZo.Windows.Forms.ActionPadPanel panelActionPad;
        private TorvoZo.Windows.Forms.ActionPad actionPad;
    }
}

namespace Torvozo.PresentationLayer
{
    partial class FormGenericCapture
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private Torvozo.PresentationLayer.ControlGenericDisplayer controlGenericDisplayer;

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.controlGenericDisplayer = new Torvozo.PresentationLayer.ControlGenericDisplayer();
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
            this.panelUserControl.Controls.Add(this.controlGenericDisplayer);
            // 
            // controlGenericDisplayer
            // 
            this.controlGenericDisplayer.AutoSize = true;
            this.controlGenericDisplayer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.controlGenericDisplayer.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.controlGenericDisplayer.Location = new System.Drawing.Point(0, 0);
            this.controlGenericDisplayer.Manager = null;
            this.controlGenericDisplayer.Name = "controlGenericDisplayer";
            this.controlGenericDisplayer.Size = new System.Drawing.Size(592, 280);
            this.controlGenericDisplayer.TabIndex = 0;
            // 
            // FormGenericCapture
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(592, 366);
            this.Name = "FormGenericCapture";
            this.Text = "FormGenericCapture";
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

namespace GDrvPF4USB
{
    partial class frmTest
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.cmdClose = new System.Windows.Forms.Button();
            this.txtDisplay = new System.Windows.Forms.TextBox();
            this.cmdPrinterInfo = new System.Windows.Forms.Button();
            this.cmdLoadFile = new System.Windows.Forms.Button();
            this.cmdPrintSample = new System.Windows.Forms.Button();
            this.cmdSendCommand = new System.Windows.Forms.Button();
            this.txtCommand = new System.Windows.Forms.TextBox();
            this.cmdPrintImage = new System.Windows.Forms.Button();
            this.cmdClear = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // cmdClose
            // 
            this.cmdClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdClose.Location = new System.Drawing.Point(489, 413);
            this.cmdClose.Name = "cmdClose";
            this.cmdClose.Size = new System.Drawing.Size(67, 26);
            this.cmdClose.TabIndex = 0;
            this.cmdClose.Text = "Close";
            this.cmdClose.UseVisualStyleBackColor = true;
            this.cmdClose.Click += new System.EventHandler(this.cmdClose_Click);
            // 
            // txtDisplay
            // 
            this.txtDisplay.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.txtDisplay.BackColor = System.Drawing.SystemColors.Window;
            this.txtDisplay.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtDisplay.Location = new System.Drawing.Point(12, 169);
            this.txtDisplay.Multiline = true;
            this.txtDisplay.Name = "txtDisplay";
            this.txtDisplay.ReadOnly = true;
            this.txtDisplay.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.txtDisplay.Size = new System.Drawing.Size(544, 238);
            this.txtDisplay.TabIndex = 12;
            // 
            // cmdPrinterInfo
            // 
            this.cmdPrinterInfo.Location = new System.Drawing.Point(12, 4);
            this.cmdPrinterInfo.Name = "cmdPrinterInfo";
            this.cmdPrinterInfo.Size = new System.Drawing.Size(130, 27);
            this.cmdPrinterInfo.TabIndex = 13;
            this.cmdPrinterInfo.Text = "Printer Info";
            this.cmdPrinterInfo.UseVisualStyleBackColor = true;
            this.cmdPrinterInfo.Click += new System.EventHandler(this.cmdPrinterInfo_Click);
            // 
            // cmdLoadFile
            // 
            this.cmdLoadFile.Location = new System.Drawing.Point(12, 37);
            this.cmdLoadFile.Name = "cmdLoadFile";
            this.cmdLoadFile.Size = new System.Drawing.Size(130, 27);
            this.cmdLoadFile.TabIndex = 14;
            this.cmdLoadFile.Text = "Load File";
            this.cmdLoadFile.UseVisualStyleBackColor = true;
            this.cmdLoadFile.Click += new System.EventHandler(this.cmdLoadFile_Click);
            // 
            // cmdPrintSample
            // 
            this.cmdPrintSample.Location = new System.Drawing.Point(12, 70);
            this.cmdPrintSample.Name = "cmdPrintSample";
            this.cmdPrintSample.Size = new System.Drawing.Size(130, 27);
            this.cmdPrintSample.TabIndex = 15;
            this.cmdPrintSample.Text = "Print Sample";
            this.cmdPrintSample.UseVisualStyleBackColor = true;
            this.cmdPrintSample.Click += new System.EventHandler(this.cmdPrintSample_Click);
            // 
            // cmdSendCommand
            // 
            this.cmdSendCommand.Location = new System.Drawing.Point(12, 136);
            this.cmdSendCommand.Name = "cmdSendCommand";
            this.cmdSendCommand.Size = new System.Drawing.Size(130, 27);
            this.cmdSendCommand.TabIndex = 16;
            this.cmdSendCommand.Text = "Send Command";
            this.cmdSendCommand.UseVisualStyleBackColor = true;
            this.cmdSendCommand.Click += new System.EventHandler(this.cmdSendCommand_Click);
            // 
            // txtCommand
            // 
            this.txtCommand.Location = new System.Drawing.Point(157, 140);
            this.txtCommand.Name = "txtCommand";
            this.txtCommand.Size = new System.Drawing.Size(89, 20);
            this.txtCommand.TabIndex = 17;
            // 
            // cmdPrintImage
            // 
            this.cmdPrintImage.Location = new System.Drawing.Point(12, 103);
            this.cmdPrintImage.Name = "cmdPrintImage";
            this.cmdPrintImage.Size = new System.Drawing.Size(130, 27);
            this.cmdPrintImage.TabIndex = 18;
            this.cmdPrintImage.Text = "Print Image";
            this.cmdPrintImage.UseVisualStyleBackColor = true;
            this.cmdPrintImage.Click += new System.EventHandler(this.cmdPrintImage_Click);
            // 
            // cmdClear
            // 
            this.cmdClear.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdClear.Location = new System.Drawing.Point(462, 133);
            this.cmdClear.Name = "cmdClear";
            this.cmdClear.Size = new System.Drawing.Size(94, 27);
            this.cmdClear.TabIndex = 20;
            this.cmdClear.Text = "Clear";
            this.cmdClear.UseVisualStyleBackColor = true;
            this.cmdClear.Click += new System.EventHandler(this.cmdClear_Click);
            // 
            // frmTest
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(568, 451);
            this.Controls.Add(this.cmdClear);
            this.Controls.Add(this.cmdPrintImage);
            this.Controls.Add(this.txtCommand);
            this.Controls.Add(this.cmdSendCommand);
            this.Controls.Add(this.cmdPrintSample);
            this.Controls.Add(this.cmdLoadFile);
            this.Controls.Add(this.cmdPrinterInfo);
            this.Controls.Add(this.txtDisplay);
            this.Controls.Add(this.cmdClose);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmTest";
            this.ShowIcon = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "frmTest";
            this.Load += new System.EventHandler(this.frmTest_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Button cmdClose;
        internal System.Windows.Forms.TextBox txtDisplay;
        private System.Windows.Forms.Button cmdPrinterInfo;
        private System.Windows.Forms.Button cmdLoadFile;
        private System.Windows.Forms.Button cmdPrintSample;
        private System.Windows.Forms.Button cmdSendCommand;
        private System.Windows.Forms.TextBox txtCommand;
        private System.Windows.Forms.Button cmdPrintImage;
        private System.Windows.Forms.Button cmdClear;
    }
}

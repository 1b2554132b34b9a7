namespace Torvozo.CashDeskPresentationLayer {
    partial class StatusChannel {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(StatusChannel));
            this.toolTip = new System.Windows.Forms.ToolTip(this.components);
            this.labelMiddleLeft = new System.Windows.Forms.Label();
            this.labelTopRight = new System.Windows.Forms.Label();
            this.labelBottom = new System.Windows.Forms.Label();
            this.labelMiddleRight = new System.Windows.Forms.Label();
            this.pictureBoxMiddleRight = new System.Windows.Forms.PictureBox();
            this.pictureBoxStatusImageC = new System.Windows.Forms.PictureBox();
            this.labelTopLeft = new System.Windows.Forms.Label();
            this.pictureBoxStatusImageD = new System.Windows.Forms.PictureBox();
            this.pictureBoxStatusImageA = new System.Windows.Forms.PictureBox();
            this.pictureBoxStatusImageB = new System.Windows.Forms.PictureBox();
            this.timerClock = new System.Windows.Forms.Timer(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxMiddleRight)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxStatusImageC)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxStatusImageD)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxStatusImageA)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxStatusImageB)).BeginInit();
            this.SuspendLayout();
            // 
            // toolTip
            // 
            this.toolTip.IsBalloon = true;
            // 
            // labelMiddleLeft
            // 
            this.labelMiddleLeft.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.labelMiddleLeft.AutoEllipsis = true;
            this.labelMiddleLeft.AutoSize = true;
            this.labelMiddleLeft.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelMiddleLeft.Location = new System.Drawing.Point(6, 24);
            this.labelMiddleLeft.Name = "labelMiddleLeft";
            this.labelMiddleLeft.Size = new System.Drawing.Size(105, 16);
            this.labelMiddleLeft.TabIndex = 1;
            this.labelMiddleLeft.Text = "labelMiddleLeft";
            this.labelMiddleLeft.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.labelMiddleLeft.Click += new System.EventHandler(this.Control_Click);
            // 
            // labelTopRight
            // 
            this.labelTopRight.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.labelTopRight.AutoEllipsis = true;
            this.labelTopRight.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelTopRight.Location = new System.Drawing.Point(197, 6);
            this.labelTopRight.Name = "labelTopRight";
            this.labelTopRight.Size = new System.Drawing.Size(205, 16);
            this.labelTopRight.TabIndex = 3;
            this.labelTopRight.Text = "labelTopRight";
            this.labelTopRight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.labelTopRight.Click += new System.EventHandler(this.Control_Click);
            // 
            // labelBottom
            // 
            this.labelBottom.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.labelBottom.AutoEllipsis = true;
            this.labelBottom.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelBottom.Location = new System.Drawing.Point(6, 42);
            this.labelBottom.Name = "labelBottom";
            this.labelBottom.Size = new System.Drawing.Size(396, 16);
            this.labelBottom.TabIndex = 2;
            this.labelBottom.Text = "labelBottom";
            this.labelBottom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.labelBottom.Click += new System.EventHandler(this.Control_Click);
            // 
            // labelMiddleRight
            // 
            this.labelMiddleRight.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.labelMiddleRight.AutoEllipsis = true;
            this.labelMiddleRight.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelMiddleRight.ForeColor = System.Drawing.Color.Green;
            this.labelMiddleRight.Location = new System.Drawing.Point(219, 24);
            this.labelMiddleRight.Name = "labelMiddleRight";
            this.labelMiddleRight.Size = new System.Drawing.Size(183, 16);
            this.labelMiddleRight.TabIndex = 4;
            this.labelMiddleRight.Text = "labelMiddleRight";
            this.labelMiddleRight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.labelMiddleRight.Click += new System.EventHandler(this.Control_Click);
            // 
            // pictureBoxMiddleRight
            // 
            this.pictureBoxMiddleRight.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.pictureBoxMiddleRight.Image = ((System.Drawing.Image)(resources.GetObject("pictureBoxMiddleRight.Image")));
            this.pictureBoxMiddleRight.Location = new System.Drawing.Point(197, 24);
            this.pictureBoxMiddleRight.Name = "pictureBoxMiddleRight";
            this.pictureBoxMiddleRight.Size = new System.Drawing.Size(16, 16);
            this.pictureBoxMiddleRight.TabIndex = 15;
            this.pictureBoxMiddleRight.TabStop = false;
            this.pictureBoxMiddleRight.Click += new System.EventHandler(this.Control_Click);
            // 
            // pictureBoxStatusImageC
            // 
            this.pictureBoxStatusImageC.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.pictureBoxStatusImageC.Location = new System.Drawing.Point(408, 36);
            this.pictureBoxStatusImageC.Name = "pictureBoxStatusImageC";
            this.pictureBoxStatusImageC.Size = new System.Drawing.Size(24, 24);
            this.pictureBoxStatusImageC.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pictureBoxStatusImageC.TabIndex = 18;
            this.pictureBoxStatusImageC.TabStop = false;
            this.pictureBoxStatusImageC.Click += new System.EventHandler(this.Control_Click);
            // 
            // labelTopLeft
            // 
            this.labelTopLeft.AutoEllipsis = true;
            this.labelTopLeft.AutoSize = true;
            this.labelTopLeft.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelTopLeft.Location = new System.Drawing.Point(6, 6);
            this.labelTopLeft.Name = "labelTopLeft";
            this.labelTopLeft.Size = new System.Drawing.Size(150, 16);
            this.labelTopLeft.TabIndex = 0;
            this.labelTopLeft.Text = "25/10/2010 16:13:24";
            this.labelTopLeft.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // pictureBoxStatusImageD
            // 
            this.pictureBoxStatusImageD.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.pictureBoxStatusImageD.Location = new System.Drawing.Point(438, 36);
            this.pictureBoxStatusImageD.Name = "pictureBoxStatusImageD";
            this.pictureBoxStatusImageD.Size = new System.Drawing.Size(24, 24);
            this.pictureBoxStatusImageD.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pictureBoxStatusImageD.TabIndex = 19;
            this.pictureBoxStatusImageD.TabStop = false;
            this.pictureBoxStatusImageD.Click += new System.EventHandler(this.Control_Click);
            // 
            // pictureBoxStatusImageA
            // 
            this.pictureBoxStatusImageA.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.pictureBoxStatusImageA.Location = new System.Drawing.Point(408, 6);
            this.pictureBoxStatusImageA.Name = "pictureBoxStatusImageA";
            this.pictureBoxStatusImageA.Size = new System.Drawing.Size(24, 24);
            this.pictureBoxStatusImageA.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pictureBoxStatusImageA.TabIndex = 25;
            this.pictureBoxStatusImageA.TabStop = false;
            this.pictureBoxStatusImageA.Click += new System.EventHandler(this.Control_Click);
            // 
            // pictureBoxStatusImageB
            // 
            this.pictureBoxStatusImageB.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.pictureBoxStatusImageB.Location = new System.Drawing.Point(438, 6);
            this.pictureBoxStatusImageB.Name = "pictureBoxStatusImageB";
            this.pictureBoxStatusImageB.Size = new System.Drawing.Size(24, 24);
            this.pictureBoxStatusImageB.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pictureBoxStatusImageB.TabIndex = 17;
            this.pictureBoxStatusImageB.TabStop = false;
            this.pictureBoxStatusImageB.Click += new System.EventHandler(this.Control_Click);
            // 
            // timerClock
            // 
            this.timerClock.Enabled = true;
            this.timerClock.Interval = 1000;
            this.timerClock.Tick += new System.EventHandler(this.timerClock_Tick);
            // 
            // StatusChannel
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.labelMiddleLeft);
            this.Controls.Add(this.labelTopRight);
            this.Controls.Add(this.labelBottom);
            this.Controls.Add(this.labelMiddleRight);
            this.Controls.Add(this.pictureBoxMiddleRight);
            this.Controls.Add(this.pictureBoxStatusImageC);
            this.Controls.Add(this.labelTopLeft);
            this.Controls.Add(this.pictureBoxStatusImageD);
            this.Controls.Add(this.pictureBoxStatusImageA);
            this.Controls.Add(this.pictureBoxStatusImageB);
            this.Name = "StatusChannel";
            this.Padding = new System.Windows.Forms.Padding(6);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxMiddleRight)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxStatusImageC)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxStatusImageD)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxStatusImageA)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxStatusImageB)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        private const int margin = 6;
        private bool _updateLayoutIsOK;

        private System.Windows.Forms.ToolTip toolTip;
        private System.Windows.Forms.PictureBox pictureBoxMiddleRight;
        private System.Windows.Forms.PictureBox pictureBoxStatusImageC;
        private System.Windows.Forms.PictureBox pictureBoxStatusImageD;
        private System.Windows.Forms.PictureBox pictureBoxStatusImageA;
        private System.Windows.Forms.PictureBox pictureBoxStatusImageB;
        private System.Windows.Forms.Label labelMiddleLeft;
        private System.Windows.Forms.Label labelTopRight;
        private System.Windows.Forms.Label labelBottom;
        private System.Windows.Forms.Label labelMiddleRight;
        private System.Windows.Forms.Label labelTopLeft;
        private System.Windows.Forms.Timer timerClock;
    }
}

namespace CheckAccount
{
    partial class frmMain
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.cmdCheckAccount = new System.Windows.Forms.Button();
            this.split = new System.Windows.Forms.SplitContainer();
            this.lblValidationCompta = new System.Windows.Forms.Label();
            this.lblCheckOpenShifts = new System.Windows.Forms.Label();
            this.cmdCheckOpenShifts = new System.Windows.Forms.Button();
            this.txtDays = new System.Windows.Forms.RichTextBox();
            this.txtShifts = new System.Windows.Forms.RichTextBox();
            ((System.ComponentModel.ISupportInitialize)(this.split)).BeginInit();
            this.split.Panel1.SuspendLayout();
            this.split.Panel2.SuspendLayout();
            this.split.SuspendLayout();
            this.SuspendLayout();
            // 
            // cmdCheckAccount
            // 
            this.cmdCheckAccount.Location = new System.Drawing.Point(12, 3);
            this.cmdCheckAccount.Name = "cmdCheckAccount";
            this.cmdCheckAccount.Size = new System.Drawing.Size(174, 23);
            this.cmdCheckAccount.TabIndex = 0;
            this.cmdCheckAccount.Text = "Check Validation Compta";
            this.cmdCheckAccount.UseVisualStyleBackColor = true;
            this.cmdCheckAccount.Click += new System.EventHandler(this.cmdCheckAccount_Click);
            // 
            // split
            // 
            this.split.Dock = System.Windows.Forms.DockStyle.Fill;
            this.split.Location = new System.Drawing.Point(0, 0);
            this.split.Name = "split";
            this.split.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // split.Panel1
            // 
            this.split.Panel1.Controls.Add(this.txtDays);
            this.split.Panel1.Controls.Add(this.lblValidationCompta);
            this.split.Panel1.Controls.Add(this.cmdCheckAccount);
            // 
            // split.Panel2
            // 
            this.split.Panel2.Controls.Add(this.txtShifts);
            this.split.Panel2.Controls.Add(this.lblCheckOpenShifts);
            this.split.Panel2.Controls.Add(this.cmdCheckOpenShifts);
            this.split.Size = new System.Drawing.Size(864, 513);
            this.split.SplitterDistance = 256;
            this.split.TabIndex = 2;
            // 
            // lblValidationCompta
            // 
            this.lblValidationCompta.AutoSize = true;
            this.lblValidationCompta.Location = new System.Drawing.Point(192, 8);
            this.lblValidationCompta.Name = "lblValidationCompta";
            this.lblValidationCompta.Size = new System.Drawing.Size(35, 13);
            this.lblValidationCompta.TabIndex = 2;
            this.lblValidationCompta.Text = "label1";
            // 
            // lblCheckOpenShifts
            // 
            this.lblCheckOpenShifts.AutoSize = true;
            this.lblCheckOpenShifts.Location = new System.Drawing.Point(192, 17);
            this.lblCheckOpenShifts.Name = "lblCheckOpenShifts";
            this.lblCheckOpenShifts.Size = new System.Drawing.Size(35, 13);
            this.lblCheckOpenShifts.TabIndex = 4;
            this.lblCheckOpenShifts.Text = "label1";
            // 
            // cmdCheckOpenShifts
            // 
            this.cmdCheckOpenShifts.Location = new System.Drawing.Point(12, 12);
            this.cmdCheckOpenShifts.Name = "cmdCheckOpenShifts";
            this.cmdCheckOpenShifts.Size = new System.Drawing.Size(174, 23);
            this.cmdCheckOpenShifts.TabIndex = 3;
            this.cmdCheckOpenShifts.Text = "Check Positions ouvertes";
            this.cmdCheckOpenShifts.UseVisualStyleBackColor = true;
            this.cmdCheckOpenShifts.Click += new System.EventHandler(this.cmdCheckOpenShifts_Click);
            // 
            // txtDays
            // 
            this.txtDays.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtDays.Font = new System.Drawing.Font("Courier New", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtDays.Location = new System.Drawing.Point(12, 32);
            this.txtDays.Name = "txtDays";
            this.txtDays.ReadOnly = true;
            this.txtDays.Size = new System.Drawing.Size(840, 210);
            this.txtDays.TabIndex = 3;
            this.txtDays.Text = "";
            // 
            // txtShifts
            // 
            this.txtShifts.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtShifts.Font = new System.Drawing.Font("Courier New", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtShifts.Location = new System.Drawing.Point(12, 41);
            this.txtShifts.Name = "txtShifts";
            this.txtShifts.ReadOnly = true;
            this.txtShifts.Size = new System.Drawing.Size(840, 200);
            this.txtShifts.TabIndex = 5;
            this.txtShifts.Text = "";
            // 
            // frmMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(864, 513);
            this.Controls.Add(this.split);
            this.Name = "frmMain";
            this.ShowIcon = false;
            this.Text = "frmMain";
            this.Shown += new System.EventHandler(this.frmMain_Shown);
            this.split.Panel1.ResumeLayout(false);
            this.split.Panel1.PerformLayout();
            this.split.Panel2.ResumeLayout(false);
            this.split.Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.split)).EndInit();
            this.split.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button cmdCheckAccount;
        private System.Windows.Forms.SplitContainer split;
        private System.Windows.Forms.Label lblValidationCompta;
        private System.Windows.Forms.Label lblCheckOpenShifts;
        private System.Windows.Forms.Button cmdCheckOpenShifts;
        private System.Windows.Forms.RichTextBox txtDays;
        private System.Windows.Forms.RichTextBox txtShifts;
    }
}

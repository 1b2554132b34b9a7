namespace TorvoZo.Windows.Forms {
    internal partial class ItemPickerPadNavigator {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Class Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ItemPickerPadNavigator));
            this.buttonShortcut = new TorvoZo.Windows.Forms.NoActivationActionButton();
            this.buttonScrollDown = new TorvoZo.Windows.Forms.NoActivationActionButton();
            this.buttonScrollUp = new TorvoZo.Windows.Forms.NoActivationActionButton();
            this.timerClick = new System.Windows.Forms.Timer(this.components);
            this.SuspendLayout();
            // 
            // buttonShortcut
            // 
            this.buttonShortcut.AutoCloseDropDown = true;
            this.buttonShortcut.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.buttonShortcut.ForeColor = System.Drawing.Color.Black;
            this.buttonShortcut.Image = ((System.Drawing.Image)(resources.GetObject("buttonShortcut.Image")));
            this.buttonShortcut.Location = new System.Drawing.Point(2, 98);
            this.buttonShortcut.MinimumSize = new System.Drawing.Size(48, 48);
            this.buttonShortcut.Name = "buttonShortcut";
            this.buttonShortcut.Size = new System.Drawing.Size(48, 48);
            this.buttonShortcut.TabIndex = 14;
            this.buttonShortcut.UseVisualStyleBackColor = true;
            // 
            // buttonScrollDown
            // 
            this.buttonScrollDown.AutoCloseDropDown = true;
            this.buttonScrollDown.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.buttonScrollDown.ForeColor = System.Drawing.Color.Black;
            this.buttonScrollDown.Image = ((System.Drawing.Image)(resources.GetObject("buttonScrollDown.Image")));
            this.buttonScrollDown.Location = new System.Drawing.Point(2, 50);
            this.buttonScrollDown.MinimumSize = new System.Drawing.Size(48, 48);
            this.buttonScrollDown.Name = "buttonScrollDown";
            this.buttonScrollDown.Size = new System.Drawing.Size(48, 48);
            this.buttonScrollDown.TabIndex = 12;
            this.buttonScrollDown.UseVisualStyleBackColor = true;
            // 
            // buttonScrollUp
            // 
            this.buttonScrollUp.AutoCloseDropDown = true;
            this.buttonScrollUp.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.buttonScrollUp.ForeColor = System.Drawing.Color.Black;
            this.buttonScrollUp.Image = ((System.Drawing.Image)(resources.GetObject("buttonScrollUp.Image")));
            this.buttonScrollUp.Location = new System.Drawing.Point(2, 2);
            this.buttonScrollUp.MinimumSize = new System.Drawing.Size(48, 48);
            this.buttonScrollUp.Name = "buttonScrollUp";
            this.buttonScrollUp.Size = new System.Drawing.Size(48, 48);
            this.buttonScrollUp.TabIndex = 13;
            this.buttonScrollUp.UseVisualStyleBackColor = true;
            // 
            // timerClick
            // 
            this.timerClick.Interval = 300;
            // 
            // ItemPickerPadNavigator
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.buttonShortcut);
            this.Controls.Add(this.buttonScrollDown);
            this.Controls.Add(this.buttonScrollUp);
            this.Name = "ItemPickerPadNavigator";
            this.Size = new System.Drawing.Size(51, 147);
            this.ResumeLayout(false);

        }

        #endregion

        internal NoActivationActionButton buttonShortcut;
        internal NoActivationActionButton buttonScrollDown;
        internal NoActivationActionButton buttonScrollUp;
        internal System.Windows.Forms.Timer timerClick;
    }
}

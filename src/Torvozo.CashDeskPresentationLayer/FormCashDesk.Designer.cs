namespace Torvozo.CashDeskPresentationLayer
{
    public partial class FormCashDesk
    {
        /// <summary>
        ///     Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        private CashDeskControl     cashDeskControl;
        private System.Windows.Forms.OpenFileDialog openFileDialog;

        /// <summary>
        ///     Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (_defaultFont != null)
                {
                    TorvoZo.Windows.Forms.CrystalReportControlsHelper.DisposePropertiesRecursively(_defaultFont, true);
                }
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
            this.Manager = null;
        }

        #region Windows Form Designer generated code

        /// <summary>
        ///     Required method for Designer support - do not modify
        ///     the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormCashDesk));
            this.cashDeskControl = new Torvozo.CashDeskPresentationLayer.CashDeskControl();
            this.openFileDialog = new System.Windows.Forms.OpenFileDialog();
            this.SuspendLayout();
            // 
            // cashDeskControl
            // 
            this.cashDeskControl.ActiveCashDeskPanelLights = ((TorvoZo.Windows.Forms.CashDeskPanelLights)((TorvoZo.Windows.Forms.CashDeskPanelLights.Device2Paper | TorvoZo.Windows.Forms.CashDeskPanelLights.Device3Paper)));
            this.cashDeskControl.BackColor = System.Drawing.Color.Transparent;
            this.cashDeskControl.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("cashDeskControl.BackgroundImage")));
            this.cashDeskControl.BackgroundImageScaling = ((System.Drawing.Image)(resources.GetObject("cashDeskControl.BackgroundImageScaling")));
            this.cashDeskControl.CutHorizontal = 499;
            this.cashDeskControl.CutVertical = 345;
            this.cashDeskControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cashDeskControl.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cashDeskControl.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cashDeskControl.Location = new System.Drawing.Point(0, 0);
            this.cashDeskControl.Manager = null;
            this.cashDeskControl.Name = "cashDeskControl";
            this.cashDeskControl.Size = new System.Drawing.Size(1016, 734);
            this.cashDeskControl.TabIndex = 0;
            this.cashDeskControl.UseTouchScreenExtension = false;
            // 
            // FormCashDesk
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(1016, 734);
            this.Controls.Add(this.cashDeskControl);
            this.DoubleBuffered = true;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MinimumSize = new System.Drawing.Size(800, 600);
            this.Name = "FormCashDesk";
            this.Text = "Cash Desk";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.ResumeLayout(false);
        }

        #endregion
    }
}

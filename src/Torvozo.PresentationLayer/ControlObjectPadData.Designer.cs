namespace Torvozo.PresentationLayer
{
    partial class ControlObjectPadData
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
            if (disposing)
            {
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(oneToOneRelation);

                if (_parentForm != null)
                    _parentForm.Activated -= ParentForm_Activated;

                if (components != null)
                    components.Dispose();
            }

            base.Dispose(disposing);

            #region Unsubscribe from every manager event

            Manager = null;

            #endregion
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ControlObjectPadData));
            this.panelMain = new System.Windows.Forms.Panel();
            this.panelValue = new System.Windows.Forms.Panel();
            this.oneToOneRelation = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.panelLabelName = new System.Windows.Forms.Panel();
            this.labelName = new System.Windows.Forms.Label();
            this.panelMain.SuspendLayout();
            this.panelValue.SuspendLayout();
            this.panelLabelName.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelMain
            // 
            this.panelMain.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelMain.Controls.Add(this.panelValue);
            this.panelMain.Controls.Add(this.panelLabelName);
            this.panelMain.Location = new System.Drawing.Point(3, 3);
            this.panelMain.Name = "panelMain";
            this.panelMain.Size = new System.Drawing.Size(259, 49);
            this.panelMain.TabIndex = 0;
            // 
            // panelValue
            // 
            this.panelValue.Controls.Add(this.oneToOneRelation);
            this.panelValue.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelValue.Location = new System.Drawing.Point(0, 26);
            this.panelValue.Name = "panelValue";
            this.panelValue.Size = new System.Drawing.Size(259, 23);
            this.panelValue.TabIndex = 0;
            // 
            // oneToOneRelation
            // 
            this.oneToOneRelation.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOneRelation.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelation.ButtonBrowseImage")));
            this.oneToOneRelation.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelation.ButtonEditImage")));
            this.oneToOneRelation.ButtonEditVisible = false;
            this.oneToOneRelation.Font = new System.Drawing.Font("Tahoma", 8.25F);
            this.oneToOneRelation.Location = new System.Drawing.Point(0, 0);
            this.oneToOneRelation.Name = "oneToOneRelation";
            this.oneToOneRelation.SelectedObject = null;
            this.oneToOneRelation.Size = new System.Drawing.Size(259, 21);
            this.oneToOneRelation.Sorted = false;
            this.oneToOneRelation.TabIndex = 0;
            this.oneToOneRelation.WithNullObject = false;
            this.oneToOneRelation.BrowseButtonClicked += new System.EventHandler(this.oneToOneRelation_BrowseButtonClicked);
            this.oneToOneRelation.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelation_SelectedObjectChanged);
            this.oneToOneRelation.Click += new System.EventHandler(this.ControlValueClick);
            this.oneToOneRelation.Leave += new System.EventHandler(this.ControlValueLeave);
            // 
            // panelLabelName
            // 
            this.panelLabelName.Controls.Add(this.labelName);
            this.panelLabelName.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelLabelName.Location = new System.Drawing.Point(0, 0);
            this.panelLabelName.Name = "panelLabelName";
            this.panelLabelName.Size = new System.Drawing.Size(259, 26);
            this.panelLabelName.TabIndex = 0;
            // 
            // labelName
            // 
            this.labelName.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelName.Location = new System.Drawing.Point(0, 0);
            this.labelName.Name = "labelName";
            this.labelName.Size = new System.Drawing.Size(259, 26);
            this.labelName.TabIndex = 0;
            this.labelName.Text = "labelName";
            this.labelName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // ControlObjectPadData
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.panelMain);
            this.Name = "ControlObjectPadData";
            this.Size = new System.Drawing.Size(265, 55);
            this.panelMain.ResumeLayout(false);
            this.panelValue.ResumeLayout(false);
            this.panelLabelName.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel panelMain;
        private System.Windows.Forms.Panel panelValue;
        private System.Windows.Forms.Panel panelLabelName;
        private System.Windows.Forms.Label labelName;
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneRelation;
    }
}

namespace Torvozo.CashDeskPresentationLayer
{
    internal partial class FormIssuingMediaConfiguration
    {
        private System.ComponentModel.IContainer components;
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneRelationTrayPositions;
        private System.Windows.Forms.Label labelTrayPositions;
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneRelationIssuingMedia;
        private System.Windows.Forms.Label labelIssuingMedia;

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormIssuingMediaConfiguration));
            this.oneToOneRelationTrayPositions = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.labelTrayPositions = new System.Windows.Forms.Label();
            this.labelIssuingMedia = new System.Windows.Forms.Label();
            this.oneToOneRelationIssuingMedia = new TorvoZo.Windows.Forms.OneToOneRelation();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
            this.panelHeader.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.panelUserControl.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelGlossaryDefinition
            // 
            this.labelGlossaryDefinition.Location = new System.Drawing.Point(54, 158);
            this.labelGlossaryDefinition.Size = new System.Drawing.Size(180, 52);
            // 
            // pictureBoxObjectImage
            // 
            this.pictureBoxObjectImage.Location = new System.Drawing.Point(8, 165);
            // 
            // panelHeader
            // 
            this.panelHeader.Size = new System.Drawing.Size(412, 26);
            // 
            // panelMain
            // 
            this.panelMain.Size = new System.Drawing.Size(412, 157);
            // 
            // panelUserControl
            // 
            this.panelUserControl.Controls.Add(this.oneToOneRelationIssuingMedia);
            this.panelUserControl.Controls.Add(this.labelIssuingMedia);
            this.panelUserControl.Controls.Add(this.oneToOneRelationTrayPositions);
            this.panelUserControl.Controls.Add(this.labelTrayPositions);
            this.panelUserControl.Size = new System.Drawing.Size(412, 131);
            // 
            // oneToOneRelationTrayPositions
            // 
            this.oneToOneRelationTrayPositions.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOneRelationTrayPositions.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationTrayPositions.ButtonBrowseImage")));
            this.oneToOneRelationTrayPositions.ButtonBrowseVisible = false;
            this.oneToOneRelationTrayPositions.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationTrayPositions.ButtonEditImage")));
            this.oneToOneRelationTrayPositions.ButtonEditVisible = false;
            this.oneToOneRelationTrayPositions.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOneRelationTrayPositions.ImeMode = System.Windows.Forms.ImeMode.On;
            this.oneToOneRelationTrayPositions.Location = new System.Drawing.Point(149, 48);
            this.oneToOneRelationTrayPositions.Name = "oneToOneRelationTrayPositions";
            this.oneToOneRelationTrayPositions.SelectedObject = null;
            this.oneToOneRelationTrayPositions.Size = new System.Drawing.Size(251, 21);
            this.oneToOneRelationTrayPositions.TabIndex = 3;
            this.oneToOneRelationTrayPositions.WithNullObject = false;
            this.oneToOneRelationTrayPositions.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationTrayPositions_SelectedObjectChanged);
            // 
            // labelTrayPositions
            // 
            this.labelTrayPositions.AutoSize = true;
            this.labelTrayPositions.Location = new System.Drawing.Point(27, 50);
            this.labelTrayPositions.Name = "labelTrayPositions";
            this.labelTrayPositions.Size = new System.Drawing.Size(93, 13);
            this.labelTrayPositions.TabIndex = 2;
            this.labelTrayPositions.Text = "labelTrayPositions";
            // 
            // labelIssuingMedia
            // 
            this.labelIssuingMedia.AutoSize = true;
            this.labelIssuingMedia.Location = new System.Drawing.Point(27, 22);
            this.labelIssuingMedia.Name = "labelIssuingMedia";
            this.labelIssuingMedia.Size = new System.Drawing.Size(91, 13);
            this.labelIssuingMedia.TabIndex = 0;
            this.labelIssuingMedia.Text = "labelIssuingMedia";
            // 
            // oneToOneRelationIssuingMedia
            // 
            this.oneToOneRelationIssuingMedia.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.oneToOneRelationIssuingMedia.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationIssuingMedia.ButtonBrowseImage")));
            this.oneToOneRelationIssuingMedia.ButtonBrowseVisible = false;
            this.oneToOneRelationIssuingMedia.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationIssuingMedia.ButtonEditImage")));
            this.oneToOneRelationIssuingMedia.ButtonEditVisible = false;
            this.oneToOneRelationIssuingMedia.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOneRelationIssuingMedia.ImeMode = System.Windows.Forms.ImeMode.On;
            this.oneToOneRelationIssuingMedia.Location = new System.Drawing.Point(149, 20);
            this.oneToOneRelationIssuingMedia.Name = "oneToOneRelationIssuingMedia";
            this.oneToOneRelationIssuingMedia.SelectedObject = null;
            this.oneToOneRelationIssuingMedia.Size = new System.Drawing.Size(251, 21);
            this.oneToOneRelationIssuingMedia.TabIndex = 1;
            this.oneToOneRelationIssuingMedia.WithNullObject = false;
            this.oneToOneRelationIssuingMedia.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationIssuingMedia_SelectedObjectChanged);
            // 
            // FormIssuingMediaConfiguration
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(412, 212);
            this.Name = "FormIssuingMediaConfiguration";
            this.Text = "FormIssuingMedia";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
            this.panelHeader.ResumeLayout(false);
            this.panelHeader.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.panelUserControl.ResumeLayout(false);
            this.panelUserControl.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}

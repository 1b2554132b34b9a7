namespace Torvozo.CashDeskPresentationLayer
{
    internal partial class FormIssuingMediaPrintConfiguration
    {
        private System.ComponentModel.IContainer components;
        private TorvoZo.Windows.Forms.OneToOneRelation oneToOneRelationIssuingMedia;
        private System.Windows.Forms.Label labelIssuingMedia;
        private System.Windows.Forms.GroupBox groupBoxHeating;
        private System.Windows.Forms.Label labelPrintIntensity;
        private System.Windows.Forms.TrackBar trackBarPrintIntensity;
        private System.Windows.Forms.Label labelMaxPrint;
        private System.Windows.Forms.Label labelMaxErase;
        private System.Windows.Forms.TrackBar trackBarEraseIntensity;
        private System.Windows.Forms.Label labelEraseIntensity;

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormIssuingMediaPrintConfiguration));
            this.oneToOneRelationIssuingMedia = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.labelIssuingMedia = new System.Windows.Forms.Label();
            this.groupBoxHeating = new System.Windows.Forms.GroupBox();
            this.labelPrintIntensity = new System.Windows.Forms.Label();
            this.trackBarPrintIntensity = new System.Windows.Forms.TrackBar();
            this.labelMaxPrint = new System.Windows.Forms.Label();
            this.labelMaxErase = new System.Windows.Forms.Label();
            this.trackBarEraseIntensity = new System.Windows.Forms.TrackBar();
            this.labelEraseIntensity = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
            this.panelHeader.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.panelUserControl.SuspendLayout();
            this.groupBoxHeating.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.trackBarPrintIntensity)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.trackBarEraseIntensity)).BeginInit();
            this.SuspendLayout();
            // 
            // labelGlossaryDefinition
            // 
            this.labelGlossaryDefinition.Location = new System.Drawing.Point(54, 204);
            this.labelGlossaryDefinition.Size = new System.Drawing.Size(269, 52);
            // 
            // pictureBoxObjectImage
            // 
            this.pictureBoxObjectImage.Location = new System.Drawing.Point(8, 211);
            // 
            // panelHeader
            // 
            this.panelHeader.Size = new System.Drawing.Size(501, 26);
            // 
            // panelMain
            // 
            this.panelMain.Size = new System.Drawing.Size(501, 200);
            // 
            // panelUserControl
            // 
            this.panelUserControl.Controls.Add(this.groupBoxHeating);
            this.panelUserControl.Controls.Add(this.oneToOneRelationIssuingMedia);
            this.panelUserControl.Controls.Add(this.labelIssuingMedia);
            this.panelUserControl.Size = new System.Drawing.Size(501, 174);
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
            this.oneToOneRelationIssuingMedia.Location = new System.Drawing.Point(134, 15);
            this.oneToOneRelationIssuingMedia.Name = "oneToOneRelationIssuingMedia";
            this.oneToOneRelationIssuingMedia.SelectedObject = null;
            this.oneToOneRelationIssuingMedia.Size = new System.Drawing.Size(355, 21);
            this.oneToOneRelationIssuingMedia.TabIndex = 18;
            this.oneToOneRelationIssuingMedia.WithNullObject = false;
            this.oneToOneRelationIssuingMedia.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationIssuingMedia_SelectedObjectChanged);
            // 
            // labelIssuingMedia
            // 
            this.labelIssuingMedia.AutoSize = true;
            this.labelIssuingMedia.Location = new System.Drawing.Point(12, 17);
            this.labelIssuingMedia.Name = "labelIssuingMedia";
            this.labelIssuingMedia.Size = new System.Drawing.Size(91, 13);
            this.labelIssuingMedia.TabIndex = 19;
            this.labelIssuingMedia.Text = "labelIssuingMedia";
            // 
            // groupBoxHeating
            // 
            this.groupBoxHeating.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBoxHeating.Controls.Add(this.labelPrintIntensity);
            this.groupBoxHeating.Controls.Add(this.trackBarPrintIntensity);
            this.groupBoxHeating.Controls.Add(this.labelMaxPrint);
            this.groupBoxHeating.Controls.Add(this.labelMaxErase);
            this.groupBoxHeating.Controls.Add(this.trackBarEraseIntensity);
            this.groupBoxHeating.Controls.Add(this.labelEraseIntensity);
            this.groupBoxHeating.Location = new System.Drawing.Point(15, 42);
            this.groupBoxHeating.Name = "groupBoxHeating";
            this.groupBoxHeating.Size = new System.Drawing.Size(474, 113);
            this.groupBoxHeating.TabIndex = 20;
            this.groupBoxHeating.TabStop = false;
            this.groupBoxHeating.Text = "groupBoxHeating";
            // 
            // labelPrintIntensity
            // 
            this.labelPrintIntensity.AutoSize = true;
            this.labelPrintIntensity.Location = new System.Drawing.Point(6, 26);
            this.labelPrintIntensity.Name = "labelPrintIntensity";
            this.labelPrintIntensity.Size = new System.Drawing.Size(75, 13);
            this.labelPrintIntensity.TabIndex = 7;
            this.labelPrintIntensity.Text = "Print Intensity";
            // 
            // trackBarPrintIntensity
            // 
            this.trackBarPrintIntensity.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.trackBarPrintIntensity.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.trackBarPrintIntensity.LargeChange = 10;
            this.trackBarPrintIntensity.Location = new System.Drawing.Point(126, 20);
            this.trackBarPrintIntensity.Maximum = 150;
            this.trackBarPrintIntensity.Minimum = 50;
            this.trackBarPrintIntensity.Name = "trackBarPrintIntensity";
            this.trackBarPrintIntensity.Size = new System.Drawing.Size(298, 45);
            this.trackBarPrintIntensity.TabIndex = 8;
            this.trackBarPrintIntensity.TickFrequency = 10;
            this.trackBarPrintIntensity.Value = 100;
            this.trackBarPrintIntensity.ValueChanged += new System.EventHandler(this.trackBarPrintIntensity_ValueChanged);
            // 
            // labelMaxPrint
            // 
            this.labelMaxPrint.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.labelMaxPrint.AutoSize = true;
            this.labelMaxPrint.Location = new System.Drawing.Point(430, 26);
            this.labelMaxPrint.Name = "labelMaxPrint";
            this.labelMaxPrint.Size = new System.Drawing.Size(39, 13);
            this.labelMaxPrint.TabIndex = 9;
            this.labelMaxPrint.Text = "100 %";
            // 
            // labelMaxErase
            // 
            this.labelMaxErase.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.labelMaxErase.AutoSize = true;
            this.labelMaxErase.Location = new System.Drawing.Point(430, 71);
            this.labelMaxErase.Name = "labelMaxErase";
            this.labelMaxErase.Size = new System.Drawing.Size(39, 13);
            this.labelMaxErase.TabIndex = 12;
            this.labelMaxErase.Text = "100 %";
            // 
            // trackBarEraseIntensity
            // 
            this.trackBarEraseIntensity.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.trackBarEraseIntensity.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.trackBarEraseIntensity.LargeChange = 10;
            this.trackBarEraseIntensity.Location = new System.Drawing.Point(126, 64);
            this.trackBarEraseIntensity.Maximum = 150;
            this.trackBarEraseIntensity.Minimum = 50;
            this.trackBarEraseIntensity.Name = "trackBarEraseIntensity";
            this.trackBarEraseIntensity.Size = new System.Drawing.Size(298, 45);
            this.trackBarEraseIntensity.TabIndex = 11;
            this.trackBarEraseIntensity.TickFrequency = 10;
            this.trackBarEraseIntensity.Value = 100;
            this.trackBarEraseIntensity.ValueChanged += new System.EventHandler(this.trackBarEraseIntensity_ValueChanged);
            // 
            // labelEraseIntensity
            // 
            this.labelEraseIntensity.AutoSize = true;
            this.labelEraseIntensity.Location = new System.Drawing.Point(6, 71);
            this.labelEraseIntensity.Name = "labelEraseIntensity";
            this.labelEraseIntensity.Size = new System.Drawing.Size(80, 13);
            this.labelEraseIntensity.TabIndex = 10;
            this.labelEraseIntensity.Text = "Erase Intensity";
            // 
            // FormIssuingMediaPrintConfiguration
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(501, 260);
            this.Name = "FormIssuingMediaPrintConfiguration";
            this.Text = "FormIssuingMediaPrintConfiguration";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
            this.panelHeader.ResumeLayout(false);
            this.panelHeader.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.panelUserControl.ResumeLayout(false);
            this.panelUserControl.PerformLayout();
            this.groupBoxHeating.ResumeLayout(false);
            this.groupBoxHeating.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.trackBarPrintIntensity)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.trackBarEraseIntensity)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}

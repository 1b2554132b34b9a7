namespace Torvozo.CashDeskPresentationLayer {

    partial class FormShiftHistory {

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel panelShiftHistory;
        private System.Windows.Forms.Panel panelGridButton;
        private TorvoZo.Windows.Forms.Grid grid;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView;
        private System.Windows.Forms.Panel panelGrid;
        private System.Windows.Forms.ToolStrip toolStripShift;
        private System.Windows.Forms.ToolStripSplitButton expandCollapseToolStripButton;
        private System.Windows.Forms.ToolStripMenuItem expandAllToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem collapseAllToolStripMenuItem;
        private System.Windows.Forms.ToolStripSplitButton filterToolStripSplitButton;
        private System.Windows.Forms.ToolStripMenuItem resetFilterToolStripMenuItem;
        private System.Windows.Forms.ToolStripButton deleteToolStripButton;
        private System.Windows.Forms.ToolStripButton detailToolStripButton;
        private TorvoZo.Windows.Forms.ActionPad actionPad;
        private System.Windows.Forms.Panel panelActionPad;

        #region Windows Form Designer generated code

        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormShiftHistory));
            this.panelShiftHistory = new System.Windows.Forms.Panel();
            this.panelGrid = new System.Windows.Forms.Panel();
            this.grid = new TorvoZo.Windows.Forms.Grid();
            this.gridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.panelGridButton = new System.Windows.Forms.Panel();
            this.toolStripShift = new System.Windows.Forms.ToolStrip();
            this.filterToolStripSplitButton = new System.Windows.Forms.ToolStripSplitButton();
            this.resetFilterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.deleteToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.detailToolStripButton = new System.Windows.Forms.ToolStripButton();
            this.expandCollapseToolStripButton = new System.Windows.Forms.ToolStripSplitButton();
            this.expandAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.collapseAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.actionPad = new TorvoZo.Windows.Forms.ActionPad();
            this.panelActionPad = new System.Windows.Forms.Panel();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
            this.panelHeader.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.panelUserControl.SuspendLayout();
            this.panelShiftHistory.SuspendLayout();
            this.panelGrid.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView)).BeginInit();
            this.panelGridButton.SuspendLayout();
            this.toolStripShift.SuspendLayout();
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
            this.labelGlossaryDefinition.AutoEllipsis = true;
            //
            // buttonClose
            //
            this.buttonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            //
            // panelUserControl
            //
            this.panelUserControl.Controls.Add(this.panelActionPad);
            this.panelUserControl.Controls.Add(this.panelShiftHistory);
            //
            // panelShiftHistory
            //
            this.panelShiftHistory.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.panelShiftHistory.AutoScroll = true;
            this.panelShiftHistory.Controls.Add(this.panelGrid);
            this.panelShiftHistory.Controls.Add(this.panelGridButton);
            this.panelShiftHistory.Location = new System.Drawing.Point(3, 5);
            this.panelShiftHistory.Name = "panelShiftHistory";
            this.panelShiftHistory.Size = new System.Drawing.Size(589, 108);
            this.panelShiftHistory.TabIndex = 12;
            //
            // panelGrid
            //
            this.panelGrid.Controls.Add(this.grid);
            this.panelGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelGrid.Location = new System.Drawing.Point(0, 0);
            this.panelGrid.Name = "panelGrid";
            this.panelGrid.Size = new System.Drawing.Size(537, 108);
            this.panelGrid.TabIndex = 15;
            //
            // grid
            //
            this.grid.DefaultImageAlignment = TorvoZo.Windows.Forms.Grid.ImageAlignment.Center;
            this.grid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grid.EmbeddedNavigator.Name = "";
            this.grid.Location = new System.Drawing.Point(0, 0);
            this.grid.MainView = this.gridView;
            this.grid.Name = "grid";
            this.grid.Size = new System.Drawing.Size(537, 108);
            this.grid.TabIndex = 0;
            this.grid.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView});
            this.grid.DoubleClick += new System.EventHandler(this.grid_DoubleClick);
            this.grid.Click += new System.EventHandler(this.grid_Click);
            //
            // gridView
            //
            this.gridView.ActiveFilterEnabled = false;
            this.gridView.Appearance.ColumnFilterButton.BackColor = System.Drawing.SystemColors.Control;
            this.gridView.Appearance.ColumnFilterButton.Options.UseBackColor = true;
            this.gridView.Appearance.Empty.BackColor = System.Drawing.Color.White;
            this.gridView.Appearance.Empty.Options.UseBackColor = true;
            this.gridView.Appearance.GroupRow.BackColor = System.Drawing.Color.White;
            this.gridView.Appearance.GroupRow.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.gridView.Appearance.GroupRow.Options.UseBackColor = true;
            this.gridView.Appearance.GroupRow.Options.UseFont = true;
            this.gridView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Style3D;
            this.gridView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus;
            this.gridView.GridControl = this.grid;
            this.gridView.GroupFooterShowMode = DevExpress.XtraGrid.Views.Grid.GroupFooterShowMode.Hidden;
            this.gridView.GroupFormat = "{2}";
            this.gridView.GroupSummary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Custom, "", null, "{0}")});
            this.gridView.Name = "gridView";
            this.gridView.OptionsBehavior.Editable = false;
            this.gridView.OptionsCustomization.AllowSort = false;
            this.gridView.OptionsPrint.PrintVertLines = false;
            this.gridView.OptionsPrint.UsePrintStyles = true;
            this.gridView.OptionsSelection.EnableAppearanceFocusedCell = false;
            this.gridView.OptionsView.RowAutoHeight = true;
            this.gridView.OptionsView.ShowColumnHeaders = false;
            this.gridView.OptionsView.ShowDetailButtons = false;
            this.gridView.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never;
            this.gridView.OptionsView.ShowGroupPanel = false;
            this.gridView.OptionsView.ShowHorzLines = false;
            this.gridView.OptionsView.ShowIndicator = false;
            this.gridView.OptionsView.ShowVertLines = false;
            this.gridView.PaintStyleName = "WindowsXP";
            this.gridView.VertScrollVisibility = DevExpress.XtraGrid.Views.Base.ScrollVisibility.Always;
            this.gridView.CustomDrawCell += new DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventHandler(this.gridView_CustomDrawCell);
            this.gridView.CustomColumnDisplayText += new DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventHandler(this.gridView_CustomColumnDisplayText);
            this.gridView.FocusedRowChanged += new DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventHandler(this.gridView_FocusedRowChanged);
            this.gridView.KeyDown += new System.Windows.Forms.KeyEventHandler(this.Control_KeyDown);
            //
            // panelGridButton
            //
            this.panelGridButton.Controls.Add(this.toolStripShift);
            this.panelGridButton.Dock = System.Windows.Forms.DockStyle.Right;
            this.panelGridButton.Location = new System.Drawing.Point(537, 0);
            this.panelGridButton.Name = "panelGridButton";
            this.panelGridButton.Size = new System.Drawing.Size(52, 108);
            this.panelGridButton.TabIndex = 13;
            //
            // toolStripShift
            //
            this.toolStripShift.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.toolStripShift.AutoSize = false;
            this.toolStripShift.BackColor = System.Drawing.Color.Transparent;
            this.toolStripShift.Dock = System.Windows.Forms.DockStyle.None;
            this.toolStripShift.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripShift.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.filterToolStripSplitButton,
            this.deleteToolStripButton,
            this.detailToolStripButton,
            this.expandCollapseToolStripButton});
            this.toolStripShift.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow;
            this.toolStripShift.Location = new System.Drawing.Point(0, 0);
            this.toolStripShift.Name = "toolStripShift";
            this.toolStripShift.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            this.toolStripShift.Size = new System.Drawing.Size(50, 111);
            this.toolStripShift.Stretch = true;
            this.toolStripShift.TabIndex = 12;
            //
            // filterToolStripSplitButton
            //
            this.filterToolStripSplitButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.filterToolStripSplitButton.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.resetFilterToolStripMenuItem});
            this.filterToolStripSplitButton.Image = ((System.Drawing.Image)(resources.GetObject("filterToolStripSplitButton.Image")));
            this.filterToolStripSplitButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.filterToolStripSplitButton.ImageTransparentColor = System.Drawing.Color.White;
            this.filterToolStripSplitButton.Name = "filterToolStripSplitButton";
            this.filterToolStripSplitButton.Size = new System.Drawing.Size(48, 36);
            this.filterToolStripSplitButton.ButtonClick += new System.EventHandler(this.filterToolStripSplitButton_ButtonClick);
            //
            // resetFilterToolStripMenuItem
            //
            this.resetFilterToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("resetFilterToolStripMenuItem.Image")));
            this.resetFilterToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.resetFilterToolStripMenuItem.Name = "resetFilterToolStripMenuItem";
            this.resetFilterToolStripMenuItem.Size = new System.Drawing.Size(156, 38);
            this.resetFilterToolStripMenuItem.Text = "Reset Filter";
            //
            // deleteToolStripButton
            //
            this.deleteToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.deleteToolStripButton.Image = ((System.Drawing.Image)(resources.GetObject("deleteToolStripButton.Image")));
            this.deleteToolStripButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.deleteToolStripButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.deleteToolStripButton.ImageTransparentColor = System.Drawing.Color.White;
            this.deleteToolStripButton.Name = "deleteToolStripButton";
            this.deleteToolStripButton.Size = new System.Drawing.Size(48, 36);
            this.deleteToolStripButton.Click += new System.EventHandler(this.buttonDelete_Click);
            //
            // detailToolStripButton
            //
            this.detailToolStripButton.BackColor = System.Drawing.Color.Transparent;
            this.detailToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.detailToolStripButton.Image = ((System.Drawing.Image)(resources.GetObject("detailToolStripButton.Image")));
            this.detailToolStripButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.detailToolStripButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.detailToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.detailToolStripButton.Name = "detailToolStripButton";
            this.detailToolStripButton.Size = new System.Drawing.Size(36, 36);
            this.detailToolStripButton.Click += new System.EventHandler(this.detailToolStripButton_Click);
            //
            // expandCollapseToolStripButton
            //
            this.expandCollapseToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.expandCollapseToolStripButton.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.expandAllToolStripMenuItem,
            this.collapseAllToolStripMenuItem});
            this.expandCollapseToolStripButton.Image = ((System.Drawing.Image)(resources.GetObject("expandCollapseToolStripButton.Image")));
            this.expandCollapseToolStripButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.expandCollapseToolStripButton.ImageTransparentColor = System.Drawing.Color.White;
            this.expandCollapseToolStripButton.Name = "expandCollapseToolStripButton";
            this.expandCollapseToolStripButton.Size = new System.Drawing.Size(48, 36);
            this.expandCollapseToolStripButton.ButtonClick += new System.EventHandler(this.ExpandCollapseToolStripButton_ButtonClick);
            //
            // expandAllToolStripMenuItem
            //
            this.expandAllToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("expandAllToolStripMenuItem.Image")));
            this.expandAllToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.expandAllToolStripMenuItem.Name = "expandAllToolStripMenuItem";
            this.expandAllToolStripMenuItem.Size = new System.Drawing.Size(155, 38);
            this.expandAllToolStripMenuItem.Text = "Expand All";
            this.expandAllToolStripMenuItem.Click += new System.EventHandler(this.ExpandAllToolStripMenuItem_Click);
            //
            // collapseAllToolStripMenuItem
            //
            this.collapseAllToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("collapseAllToolStripMenuItem.Image")));
            this.collapseAllToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.collapseAllToolStripMenuItem.Name = "collapseAllToolStripMenuItem";
            this.collapseAllToolStripMenuItem.Size = new System.Drawing.Size(155, 38);
            this.collapseAllToolStripMenuItem.Text = "Collapse All";
            this.collapseAllToolStripMenuItem.Click += new System.EventHandler(this.CollapseAllToolStripMenuItem_Click);
            //
            // actionPad
            //
            this.actionPad.BackColor = System.Drawing.Color.Transparent;
            this.actionPad.CutHorizontal = 11;
            this.actionPad.CutVertical = 11;
            this.actionPad.Dock = System.Windows.Forms.DockStyle.Fill;
            this.actionPad.FileName = "";
            this.actionPad.Font = new System.Drawing.Font("Tahoma", 8.25F);
            this.actionPad.Location = new System.Drawing.Point(0, 0);
            this.actionPad.Margin = 8;
            this.actionPad.Name = "actionPad";
            this.actionPad.Size = new System.Drawing.Size(586, 152);
            this.actionPad.TabIndex = 0;
            //
            // panelActionPad
            //
            this.panelActionPad.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.panelActionPad.Controls.Add(this.actionPad);
            this.panelActionPad.Location = new System.Drawing.Point(3, 119);
            this.panelActionPad.Name = "panelActionPad";
            this.panelActionPad.Size = new System.Drawing.Size(586, 152);
            this.panelActionPad.TabIndex = 13;
            //
            // FormShiftHistory
            //
            this.AcceptButton = this.buttonClose;
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.CancelButton = this.buttonClose;
            this.ClientSize = new System.Drawing.Size(592, 366);
            this.Name = "FormShiftHistory";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
            this.panelHeader.ResumeLayout(false);
            this.panelHeader.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.panelUserControl.ResumeLayout(false);
            this.panelShiftHistory.ResumeLayout(false);
            this.panelGrid.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView)).EndInit();
            this.panelGridButton.ResumeLayout(false);
            this.toolStripShift.ResumeLayout(false);
            this.toolStripShift.PerformLayout();
            this.panelActionPad.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}

namespace Torvozo.CashDeskPresentationLayer
{
    partial class ControlAdditionalProducts
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ControlAdditionalProducts));
            this.panelActionPad = new TorvoZo.Windows.Forms.ActionPadPanel();
            this.actionPad = new TorvoZo.Windows.Forms.ActionPad();
            this.panelAdditionalProducts = new System.Windows.Forms.Panel();
            this.grid = new TorvoZo.Windows.Forms.Grid();
            this.gridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.panelTotalAdditionalProducts = new System.Windows.Forms.Panel();
            this.labelAdditionalProducts_Value = new System.Windows.Forms.Label();
            this.labelAdditionalProducts_Text = new System.Windows.Forms.Label();
            this.panelTotalWithout = new System.Windows.Forms.Panel();
            this.labelWithout_Text = new System.Windows.Forms.Label();
            this.labelWithout_Value = new System.Windows.Forms.Label();
            this.panelTotalWith = new System.Windows.Forms.Panel();
            this.groupBoxTotal = new System.Windows.Forms.GroupBox();
            this.labelWith_Value = new System.Windows.Forms.Label();
            this.labelWith_Text = new System.Windows.Forms.Label();
            this.panelButton = new System.Windows.Forms.Panel();
            this.toolStrip = new System.Windows.Forms.ToolStrip();
            this.buttonEdit = new System.Windows.Forms.ToolStripButton();
            this.buttonCheck = new System.Windows.Forms.ToolStripButton();
            this.tableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.panelActionPad.SuspendLayout();
            this.panelAdditionalProducts.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView)).BeginInit();
            this.panelTotalAdditionalProducts.SuspendLayout();
            this.panelTotalWithout.SuspendLayout();
            this.panelTotalWith.SuspendLayout();
            this.groupBoxTotal.SuspendLayout();
            this.panelButton.SuspendLayout();
            this.toolStrip.SuspendLayout();
            this.tableLayoutPanel.SuspendLayout();
            this.SuspendLayout();
            //
            // panelActionPad
            //
            this.panelActionPad.BackColor = System.Drawing.Color.Transparent;
            this.tableLayoutPanel.SetColumnSpan(this.panelActionPad, 2);
            this.panelActionPad.Controls.Add(this.actionPad);
            this.panelActionPad.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelActionPad.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.panelActionPad.Location = new System.Drawing.Point(2, 288);
            this.panelActionPad.Name = "panelActionPad";
            this.panelActionPad.ShadeGroups = false;
            this.panelActionPad.Size = new System.Drawing.Size(624, 241);
            this.panelActionPad.SmartResize = false;
            this.panelActionPad.TabIndex = 4;
            //
            // actionPad
            //
            this.actionPad.BackColor = System.Drawing.Color.Transparent;
            this.actionPad.CutHorizontal = 15;
            this.actionPad.CutVertical = 15;
            this.actionPad.Dock = System.Windows.Forms.DockStyle.Fill;
            this.actionPad.FileName = "";
            this.actionPad.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.actionPad.Location = new System.Drawing.Point(0, 0);
            this.actionPad.Margin = 8;
            this.actionPad.Name = "actionPad";
            this.actionPad.Size = new System.Drawing.Size(624, 241);
            this.actionPad.TabIndex = 0;
            //
            // panelAdditionalProducts
            //
            this.panelAdditionalProducts.BackColor = System.Drawing.SystemColors.Window;
            this.panelAdditionalProducts.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.panelAdditionalProducts.Controls.Add(this.grid);
            this.panelAdditionalProducts.Controls.Add(this.panelTotalAdditionalProducts);
            this.panelAdditionalProducts.Controls.Add(this.panelTotalWithout);
            this.panelAdditionalProducts.Controls.Add(this.panelTotalWith);
            this.panelAdditionalProducts.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelAdditionalProducts.Location = new System.Drawing.Point(3, 3);
            this.panelAdditionalProducts.Name = "panelAdditionalProducts";
            this.panelAdditionalProducts.Size = new System.Drawing.Size(572, 280);
            this.panelAdditionalProducts.TabIndex = 0;
            //
            // grid
            //
            this.grid.DefaultImageAlignment = TorvoZo.Windows.Forms.Grid.ImageAlignment.TopCenter;
            this.grid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grid.EmbeddedNavigator.Name = "";
            this.grid.Location = new System.Drawing.Point(0, 0);
            this.grid.MainView = this.gridView;
            this.grid.Name = "grid";
            this.grid.Size = new System.Drawing.Size(568, 187);
            this.grid.TabIndex = 0;
            this.grid.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView});
            //
            // gridView
            //
            this.gridView.ActiveFilterEnabled = false;
            this.gridView.Appearance.Row.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.gridView.Appearance.Row.Options.UseFont = true;
            this.gridView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.gridView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus;
            this.gridView.GridControl = this.grid;
            this.gridView.Name = "gridView";
            this.gridView.OptionsBehavior.Editable = false;
            this.gridView.OptionsPrint.UsePrintStyles = true;
            this.gridView.OptionsSelection.EnableAppearanceFocusedCell = false;
            this.gridView.OptionsSelection.EnableAppearanceHideSelection = false;
            this.gridView.OptionsView.RowAutoHeight = true;
            this.gridView.OptionsView.ShowColumnHeaders = false;
            this.gridView.OptionsView.ShowDetailButtons = false;
            this.gridView.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never;
            this.gridView.OptionsView.ShowGroupPanel = false;
            this.gridView.OptionsView.ShowHorzLines = false;
            this.gridView.OptionsView.ShowIndicator = false;
            this.gridView.OptionsView.ShowVertLines = false;
            this.gridView.PaintStyleName = "WindowsXP";
            this.gridView.ShowButtonMode = DevExpress.XtraGrid.Views.Base.ShowButtonModeEnum.ShowForFocusedRow;
            this.gridView.CustomDrawCell += new DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventHandler(this.gridView_CustomDrawCell);
            this.gridView.FocusedRowChanged += new DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventHandler(this.gridView_FocusedRowChanged);
            this.gridView.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.gridView_KeyPress);
            this.gridView.MouseDown += new System.Windows.Forms.MouseEventHandler(this.gridView_MouseDown);
            //
            // panelTotalAdditionalProducts
            //
            this.panelTotalAdditionalProducts.Controls.Add(this.labelAdditionalProducts_Value);
            this.panelTotalAdditionalProducts.Controls.Add(this.labelAdditionalProducts_Text);
            this.panelTotalAdditionalProducts.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelTotalAdditionalProducts.Location = new System.Drawing.Point(0, 187);
            this.panelTotalAdditionalProducts.Name = "panelTotalAdditionalProducts";
            this.panelTotalAdditionalProducts.Size = new System.Drawing.Size(568, 27);
            this.panelTotalAdditionalProducts.TabIndex = 0;
            //
            // labelAdditionalProducts_Value
            //
            this.labelAdditionalProducts_Value.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.labelAdditionalProducts_Value.AutoEllipsis = true;
            this.labelAdditionalProducts_Value.BackColor = System.Drawing.Color.Transparent;
            this.labelAdditionalProducts_Value.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelAdditionalProducts_Value.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(5)))), ((int)(((byte)(5)))), ((int)(((byte)(5)))));
            this.labelAdditionalProducts_Value.Location = new System.Drawing.Point(423, 3);
            this.labelAdditionalProducts_Value.Name = "labelAdditionalProducts_Value";
            this.labelAdditionalProducts_Value.Size = new System.Drawing.Size(144, 21);
            this.labelAdditionalProducts_Value.TabIndex = 1;
            this.labelAdditionalProducts_Value.Text = "0,00 €";
            this.labelAdditionalProducts_Value.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            //
            // labelAdditionalProducts_Text
            //
            this.labelAdditionalProducts_Text.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.labelAdditionalProducts_Text.AutoEllipsis = true;
            this.labelAdditionalProducts_Text.BackColor = System.Drawing.Color.Transparent;
            this.labelAdditionalProducts_Text.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelAdditionalProducts_Text.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(5)))), ((int)(((byte)(5)))), ((int)(((byte)(5)))));
            this.labelAdditionalProducts_Text.Location = new System.Drawing.Point(3, 3);
            this.labelAdditionalProducts_Text.Name = "labelAdditionalProducts_Text";
            this.labelAdditionalProducts_Text.Size = new System.Drawing.Size(420, 21);
            this.labelAdditionalProducts_Text.TabIndex = 0;
            this.labelAdditionalProducts_Text.Text = "Total Additional Products:";
            this.labelAdditionalProducts_Text.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            //
            // panelTotalWithout
            //
            this.panelTotalWithout.Controls.Add(this.labelWithout_Text);
            this.panelTotalWithout.Controls.Add(this.labelWithout_Value);
            this.panelTotalWithout.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelTotalWithout.Location = new System.Drawing.Point(0, 214);
            this.panelTotalWithout.Name = "panelTotalWithout";
            this.panelTotalWithout.Size = new System.Drawing.Size(568, 27);
            this.panelTotalWithout.TabIndex = 1;
            //
            // labelWithout_Text
            //
            this.labelWithout_Text.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.labelWithout_Text.AutoEllipsis = true;
            this.labelWithout_Text.BackColor = System.Drawing.Color.Transparent;
            this.labelWithout_Text.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelWithout_Text.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(5)))), ((int)(((byte)(5)))), ((int)(((byte)(5)))));
            this.labelWithout_Text.Location = new System.Drawing.Point(3, 6);
            this.labelWithout_Text.Name = "labelWithout_Text";
            this.labelWithout_Text.Size = new System.Drawing.Size(420, 21);
            this.labelWithout_Text.TabIndex = 0;
            this.labelWithout_Text.Text = "Total without Additional Products:";
            this.labelWithout_Text.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            //
            // labelWithout_Value
            //
            this.labelWithout_Value.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.labelWithout_Value.AutoEllipsis = true;
            this.labelWithout_Value.BackColor = System.Drawing.Color.Transparent;
            this.labelWithout_Value.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelWithout_Value.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(5)))), ((int)(((byte)(5)))), ((int)(((byte)(5)))));
            this.labelWithout_Value.Location = new System.Drawing.Point(423, 6);
            this.labelWithout_Value.Name = "labelWithout_Value";
            this.labelWithout_Value.Size = new System.Drawing.Size(144, 21);
            this.labelWithout_Value.TabIndex = 1;
            this.labelWithout_Value.Text = "0,00 €";
            this.labelWithout_Value.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            //
            // panelTotalWith
            //
            this.panelTotalWith.Controls.Add(this.groupBoxTotal);
            this.panelTotalWith.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelTotalWith.Location = new System.Drawing.Point(0, 241);
            this.panelTotalWith.Name = "panelTotalWith";
            this.panelTotalWith.Size = new System.Drawing.Size(568, 35);
            this.panelTotalWith.TabIndex = 0;
            //
            // groupBoxTotal
            //
            this.groupBoxTotal.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBoxTotal.Controls.Add(this.labelWith_Value);
            this.groupBoxTotal.Controls.Add(this.labelWith_Text);
            this.groupBoxTotal.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.groupBoxTotal.Location = new System.Drawing.Point(-3, 0);
            this.groupBoxTotal.Margin = new System.Windows.Forms.Padding(0);
            this.groupBoxTotal.Name = "groupBoxTotal";
            this.groupBoxTotal.Size = new System.Drawing.Size(576, 37);
            this.groupBoxTotal.TabIndex = 0;
            this.groupBoxTotal.TabStop = false;
            //
            // labelWith_Value
            //
            this.labelWith_Value.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.labelWith_Value.AutoEllipsis = true;
            this.labelWith_Value.BackColor = System.Drawing.Color.Transparent;
            this.labelWith_Value.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelWith_Value.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(5)))), ((int)(((byte)(5)))), ((int)(((byte)(5)))));
            this.labelWith_Value.Location = new System.Drawing.Point(427, 13);
            this.labelWith_Value.Name = "labelWith_Value";
            this.labelWith_Value.Size = new System.Drawing.Size(144, 21);
            this.labelWith_Value.TabIndex = 1;
            this.labelWith_Value.Text = "0,00 €";
            this.labelWith_Value.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            //
            // labelWith_Text
            //
            this.labelWith_Text.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.labelWith_Text.AutoEllipsis = true;
            this.labelWith_Text.BackColor = System.Drawing.Color.Transparent;
            this.labelWith_Text.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelWith_Text.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(5)))), ((int)(((byte)(5)))), ((int)(((byte)(5)))));
            this.labelWith_Text.Location = new System.Drawing.Point(6, 13);
            this.labelWith_Text.Name = "labelWith_Text";
            this.labelWith_Text.Size = new System.Drawing.Size(420, 21);
            this.labelWith_Text.TabIndex = 0;
            this.labelWith_Text.Text = "Total with Additional Products:";
            this.labelWith_Text.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            //
            // panelButton
            //
            this.panelButton.Controls.Add(this.toolStrip);
            this.panelButton.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelButton.Location = new System.Drawing.Point(581, 3);
            this.panelButton.Name = "panelButton";
            this.panelButton.Size = new System.Drawing.Size(44, 280);
            this.panelButton.TabIndex = 183;
            //
            // toolStrip
            //
            this.toolStrip.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
                        | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.toolStrip.AutoSize = false;
            this.toolStrip.BackColor = System.Drawing.Color.Transparent;
            this.toolStrip.Dock = System.Windows.Forms.DockStyle.None;
            this.toolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.buttonEdit,
            this.buttonCheck});
            this.toolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow;
            this.toolStrip.Location = new System.Drawing.Point(1, 0);
            this.toolStrip.Name = "toolStrip";
            this.toolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            this.toolStrip.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.toolStrip.Size = new System.Drawing.Size(44, 285);
            this.toolStrip.Stretch = true;
            this.toolStrip.TabIndex = 0;
            //
            // buttonEdit
            //
            this.buttonEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.buttonEdit.Image = ((System.Drawing.Image)(resources.GetObject("buttonEdit.Image")));
            this.buttonEdit.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.buttonEdit.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.buttonEdit.Name = "buttonEdit";
            this.buttonEdit.Size = new System.Drawing.Size(42, 36);
            this.buttonEdit.Click += new System.EventHandler(this.buttonEdit_Click);
            //
            // buttonCheck
            //
            this.buttonCheck.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.buttonCheck.Image = ((System.Drawing.Image)(resources.GetObject("buttonCheck.Image")));
            this.buttonCheck.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.buttonCheck.ImageTransparentColor = System.Drawing.Color.Black;
            this.buttonCheck.Name = "buttonCheck";
            this.buttonCheck.Size = new System.Drawing.Size(42, 40);
            this.buttonCheck.Click += new System.EventHandler(this.buttonCheck_Click);
            //
            // tableLayoutPanel
            //
            this.tableLayoutPanel.ColumnCount = 2;
            this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50F));
            this.tableLayoutPanel.Controls.Add(this.panelAdditionalProducts, 0, 0);
            this.tableLayoutPanel.Controls.Add(this.panelButton, 1, 0);
            this.tableLayoutPanel.Controls.Add(this.panelActionPad, 0, 1);
            this.tableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel.Name = "tableLayoutPanel";
            this.tableLayoutPanel.RowCount = 2;
            this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 245F));
            this.tableLayoutPanel.Size = new System.Drawing.Size(628, 531);
            this.tableLayoutPanel.TabIndex = 6;
            //
            // ControlAdditionalProducts
            //
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.tableLayoutPanel);
            this.DoubleBuffered = true;
            this.Name = "ControlAdditionalProducts";
            this.Size = new System.Drawing.Size(628, 531);
            this.panelActionPad.ResumeLayout(false);
            this.panelAdditionalProducts.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView)).EndInit();
            this.panelTotalAdditionalProducts.ResumeLayout(false);
            this.panelTotalWithout.ResumeLayout(false);
            this.panelTotalWith.ResumeLayout(false);
            this.groupBoxTotal.ResumeLayout(false);
            this.panelButton.ResumeLayout(false);
            this.toolStrip.ResumeLayout(false);
            this.toolStrip.PerformLayout();
            this.tableLayoutPanel.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        private System.Windows.Forms.Label labelWithout_Value;
        private TorvoZo.Windows.Forms.Grid grid;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView;
        private TorvoZo.Windows.Forms.ActionPadPanel panelActionPad;
        private TorvoZo.Windows.Forms.ActionPad actionPad;
        private System.Windows.Forms.Panel panelAdditionalProducts;
        private System.Windows.Forms.Label labelWithout_Text;
        private System.Windows.Forms.GroupBox groupBoxTotal;
        private System.Windows.Forms.Label labelWith_Value;
        private System.Windows.Forms.Label labelWith_Text;
        private System.Windows.Forms.Label labelAdditionalProducts_Value;
        private System.Windows.Forms.Label labelAdditionalProducts_Text;
        private System.Windows.Forms.Panel panelButton;
        private System.Windows.Forms.ToolStrip toolStrip;
        private System.Windows.Forms.ToolStripButton buttonCheck;
        private System.Windows.Forms.ToolStripButton buttonEdit;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel;
        private System.Windows.Forms.Panel panelTotalAdditionalProducts;
        private System.Windows.Forms.Panel panelTotalWithout;
        private System.Windows.Forms.Panel panelTotalWith;
        #endregion
    }
}

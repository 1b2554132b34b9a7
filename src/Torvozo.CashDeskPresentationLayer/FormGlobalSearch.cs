/*
 * Shows a global search window that mirrors the state of an IGlobalSearchWindowManager: the
 * manager's FilterList becomes a column of link labels, and its SearchResultDataTable becomes a
 * stack of UserControlResult rows. Assigning Manager subscribes to its PropertyChanged and
 * CloseWindowRequired events and at once replays an "AllProperties" change, so both areas are
 * built as soon as a manager is attached. Clicking a filter link asks the manager for a row filter
 * string, applies it to the table's default view and rebuilds the results. Clicking a result hands
 * its DataRow back to the manager's DisplayResultFor.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    public class FormGlobalSearch : TorvoZo.Windows.Forms.SecondaryWindowForm
    {
        /// <summary>
        /// Upper bound on the result controls UpdateResultArea builds; a table with 25 matching
        /// rows shows only its first 10.
        /// </summary>
        private const int _cResultNumberInPage = 10;

        private IGlobalSearchWindowManager _manager = null;
        /// <summary>
        /// Handlers are removed from the previous manager before it is replaced, so a replaced or
        /// cleared manager no longer drives this form. The value is also forwarded to the base
        /// form's Manager. After attaching a non-null manager, the synthetic "AllProperties"
        /// notification refreshes the filter and result areas immediately.
        /// </summary>
        public IGlobalSearchWindowManager Manager
        {
            get { return _manager; }
            set
            {
                if (Manager != null)
                {
                    Manager.CloseWindowRequired -= new EventHandler(Manager_CloseWindowRequired);
                    Manager.PropertyChanged -= new PropertyChangedEventHandler(Manager_PropertyChanged);
                }

                _manager = value;
                base.Manager = _manager;

                if (Manager != null)
                {
                    Manager.CloseWindowRequired += new EventHandler(Manager_CloseWindowRequired);
                    Manager.PropertyChanged += new PropertyChangedEventHandler(Manager_PropertyChanged);
                    Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
                }
            }
        }

        public FormGlobalSearch(IGlobalSearchWindowManager manager)
        {
            InitializeComponent();
            // InitializeComponent must run first because the Manager setter immediately fills
            // flowLayoutPanelFilters and panelResult.
            Manager = manager;
        }

        /// <summary>
        /// This is the table the form is currently subscribed to. It is kept apart from
        /// Manager.SearchResultDataTable so the old table's handlers can still be removed after the
        /// manager swaps in a new table.
        /// </summary>
        private DataTable CurrentDataTable { get; set; }

        private void Manager_CloseWindowRequired(object sender, System.EventArgs e)
        {
            Close();
        }

        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // "AllProperties" is the name the Manager setter sends to make every branch run.
            if (e.PropertyName == "FilterList" || e.PropertyName == "AllProperties")
            {
                UpdateFilterArea();
            }

            if (e.PropertyName == "SearchResultDataTable" || e.PropertyName == "AllProperties")
            {
                UpdateCurrentDataTable();
            }
        }

        /// <summary>
        /// Moves the table subscriptions from the previous table to the manager's current one, or
        /// to none when there is no manager, and then redraws the results. A null table leaves
        /// CurrentDataTable null, which UpdateResultArea shows as an empty panel.
        /// </summary>
        private void UpdateCurrentDataTable()
        {
            if (CurrentDataTable != null)
            {
                CurrentDataTable.TableNewRow -= new DataTableNewRowEventHandler(CurrentDataTable_TableNewRow);
                CurrentDataTable.RowChanged -= new DataRowChangeEventHandler(CurrentDataTable_RowChanged);
                CurrentDataTable.RowDeleted -= new DataRowChangeEventHandler(CurrentDataTable_RowDeleted);
                CurrentDataTable.TableCleared -= new DataTableClearEventHandler(CurrentDataTable_TableCleared);

                CurrentDataTable.DefaultView.ListChanged -= new ListChangedEventHandler(DefaultView_ListChanged);
            }

            CurrentDataTable = (Manager != null ? Manager.SearchResultDataTable : null);

            if (CurrentDataTable != null)
            {
                CurrentDataTable.TableNewRow += new DataTableNewRowEventHandler(CurrentDataTable_TableNewRow);
                CurrentDataTable.RowChanged += new DataRowChangeEventHandler(CurrentDataTable_RowChanged);
                CurrentDataTable.RowDeleted += new DataRowChangeEventHandler(CurrentDataTable_RowDeleted);
                CurrentDataTable.TableCleared += new DataTableClearEventHandler(CurrentDataTable_TableCleared);

                CurrentDataTable.DefaultView.ListChanged += new ListChangedEventHandler(DefaultView_ListChanged);
            }

            UpdateResultArea();
        }

        private void UpdateFilterArea()
        {
            // The filter column is hidden when there is no manager, when the list is null or when
            // the array is empty.
            flowLayoutPanelFilters.Visible = (Manager != null && Manager.FilterList != null && Manager.FilterList.Length > 0);
            if (flowLayoutPanelFilters.Controls.Count > 0)
            {
                // The controls are copied to an array before the loop because Remove changes the
                // live collection. Each control is unhooked and then disposed explicitly, since
                // removing it from the panel does not dispose it.
                Control[] controls = new Control[flowLayoutPanelFilters.Controls.Count];
                flowLayoutPanelFilters.Controls.CopyTo(controls, 0);
                foreach (Control control in controls)
                {
                    if (control is LinkLabel)
                    {
                        ((LinkLabel) control).Click -= new EventHandler(LinkLabelFilter_Click);
                    }
                    flowLayoutPanelFilters.Controls.Remove(control);
                    control.Dispose();
                }
            }
            flowLayoutPanelFilters.Controls.Clear();
            if (Manager != null && Manager.FilterList != null && Manager.FilterList.Length > 0)
            {
                foreach (TorvoZo.Windows.Forms.OneToOneRelationStruct oneToOneRelationStruct in Manager.FilterList)
                {
                    LinkLabel linkLabel = new LinkLabel();
                    linkLabel.Text = oneToOneRelationStruct.DisplayedName;
                    // The struct is kept in Tag so LinkLabelFilter_Click can tell which filter was
                    // chosen.
                    linkLabel.Tag = oneToOneRelationStruct;
                    linkLabel.Click += new EventHandler(LinkLabelFilter_Click);

                    flowLayoutPanelFilters.Controls.Add(linkLabel);
                }
            }
        }

        private void LinkLabelFilter_Click(object sender, System.EventArgs e)
        {
            // The click is ignored when there is no manager, no table to filter, or when the Tag
            // is not a filter struct.
            if (!(sender is LinkLabel) || Manager == null || CurrentDataTable == null) { return; }
            LinkLabel linkLabel = (LinkLabel) sender;
            if (!(linkLabel.Tag is TorvoZo.Windows.Forms.OneToOneRelationStruct)) { return; }

            string filterString = Manager.GetFilterStringFor((TorvoZo.Windows.Forms.OneToOneRelationStruct) linkLabel.Tag);
            // The default view's RowFilter is set here; UpdateResultArea then rebuilds the list
            // from this filter.
            CurrentDataTable.DefaultView.RowFilter = filterString;
            UpdateResultArea();
        }

        /// <summary>
        /// Rebuilds the result panel from scratch on every call. Old UserControlResult instances
        /// are unhooked and disposed, and then up to _cResultNumberInPage new ones are created from
        /// CurrentDataTable.
        /// </summary>
        private void UpdateResultArea()
        {
            if (panelResult.Controls.Count > 0)
            {
                Control[] controls = new Control[panelResult.Controls.Count];
                panelResult.Controls.CopyTo(controls, 0);
                foreach (Control control in controls)
                {
                    if (control is UserControlResult)
                    {
                        ((UserControlResult) control).LinkLabelClick -= new EventHandler(UserControlResult_LinkLabelClick);
                    }
                    panelResult.Controls.Remove(control);
                    control.Dispose();
                }
            }
            panelResult.Controls.Clear();

            // The panel stays empty when there is no table or the table has no rows. This test
            // uses the unfiltered row count.
            if (CurrentDataTable == null || CurrentDataTable.Rows.Count == 0) { return; }

            DataTable dataTable = CurrentDataTable;
            // When a RowFilter is set, DefaultView.ToTable() builds a new table holding only the
            // matching rows, in view order. Without a filter, the original table is read directly.
            // Example: 30 rows with a filter matching 4 give 4 result controls, and the same rows
            // with no filter give 10.
            if (!string.IsNullOrEmpty(CurrentDataTable.DefaultView.RowFilter))
            {
                dataTable = CurrentDataTable.DefaultView.ToTable();
            }
            for (int i = 0; i < _cResultNumberInPage && i < dataTable.Rows.Count; i++)
            {
                UserControlResult userControl = new UserControlResult();
                userControl.ResultDataRow = dataTable.Rows[i];
                userControl.LinkLabelClick += new EventHandler(UserControlResult_LinkLabelClick);

                // With Dock Top, the control at the front docks last. Bringing each new control to
                // the front therefore stacks the rows in table order from top to bottom.
                userControl.Dock = DockStyle.Top;
                panelResult.Controls.Add(userControl);
                userControl.BringToFront();
            }
        }

        /// <summary>
        /// Passes the DataRow of the clicked result to the manager, which decides how to present
        /// it.
        /// </summary>
        private void UserControlResult_LinkLabelClick(object sender, System.EventArgs e)
        {
            if (!(sender is UserControlResult) || Manager == null) { return; }
            Manager.DisplayResultFor(((UserControlResult) sender).ResultDataRow);
        }

        private void CurrentDataTable_TableNewRow(object sender, DataTableNewRowEventArgs e)
        {
        }

        private void CurrentDataTable_RowChanged(object sender, DataRowChangeEventArgs e)
        {
        }

        private void CurrentDataTable_RowDeleted(object sender, DataRowChangeEventArgs e)
        {
        }

        private void CurrentDataTable_TableCleared(object sender, DataTableClearEventArgs e)
        {
        }

        private void DefaultView_ListChanged(object sender, ListChangedEventArgs e)
        {
        }
 
        /// <summary>
        /// After base disposal, setting Manager to null unhooks the manager's events. The three
        /// Update calls then unhook the table and dispose the filter and result controls that were
        /// created at run time.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null) { components.Dispose(); }
            }
            base.Dispose(disposing);

            Manager = null;
            UpdateCurrentDataTable();
            UpdateFilterArea();
            UpdateResultArea();
        }

        #region Windows Form Designer generated code
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel panelSearch;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelFilters;
        private System.Windows.Forms.Button buttonSearch;
        private System.Windows.Forms.TextBox textBoxSearch;
        private System.Windows.Forms.Label labelSearch;
        private System.Windows.Forms.Panel panelResult;
        
        #region InitializeComponent()
        /// <summary>
        /// Docks the search panel along the top, the filter column on the left and the scrolling
        /// result panel over the remaining space, all inside the base form's panelUserControl.
        /// </summary>
        private void InitializeComponent()
        {
			this.panelSearch = new System.Windows.Forms.Panel();
			this.buttonSearch = new System.Windows.Forms.Button();
			this.textBoxSearch = new System.Windows.Forms.TextBox();
			this.labelSearch = new System.Windows.Forms.Label();
			this.flowLayoutPanelFilters = new System.Windows.Forms.FlowLayoutPanel();
			this.panelResult = new System.Windows.Forms.Panel();
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
			this.panelHeader.SuspendLayout();
			this.panelMain.SuspendLayout();
			this.panelUserControl.SuspendLayout();
			this.panelSearch.SuspendLayout();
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
			// panelUserControl
			// 
			this.panelUserControl.Controls.Add(this.panelResult);
			this.panelUserControl.Controls.Add(this.flowLayoutPanelFilters);
			this.panelUserControl.Controls.Add(this.panelSearch);
			// 
			// panelSearch
			// 
			this.panelSearch.Controls.Add(this.buttonSearch);
			this.panelSearch.Controls.Add(this.textBoxSearch);
			this.panelSearch.Controls.Add(this.labelSearch);
			this.panelSearch.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelSearch.Location = new System.Drawing.Point(0, 0);
			this.panelSearch.Name = "panelSearch";
			this.panelSearch.Size = new System.Drawing.Size(592, 72);
			this.panelSearch.TabIndex = 0;
			// 
			// buttonSearch
			// 
			this.buttonSearch.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.buttonSearch.AutoSize = true;
			this.buttonSearch.Font = new System.Drawing.Font("Tahoma", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.buttonSearch.Location = new System.Drawing.Point(418, 28);
			this.buttonSearch.Name = "buttonSearch";
			this.buttonSearch.Size = new System.Drawing.Size(85, 33);
			this.buttonSearch.TabIndex = 2;
			this.buttonSearch.Text = "Search";
			this.buttonSearch.UseVisualStyleBackColor = true;
			// 
			// textBoxSearch
			// 
			this.textBoxSearch.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxSearch.Font = new System.Drawing.Font("Tahoma", 14.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.textBoxSearch.Location = new System.Drawing.Point(89, 29);
			this.textBoxSearch.Name = "textBoxSearch";
			this.textBoxSearch.Size = new System.Drawing.Size(323, 30);
			this.textBoxSearch.TabIndex = 1;
			// 
			// labelSearch
			// 
			this.labelSearch.AutoSize = true;
			this.labelSearch.Font = new System.Drawing.Font("Tahoma", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.labelSearch.Location = new System.Drawing.Point(85, 7);
			this.labelSearch.Name = "labelSearch";
			this.labelSearch.Size = new System.Drawing.Size(106, 19);
			this.labelSearch.TabIndex = 0;
			this.labelSearch.Text = "Global Search";
			// 
			// flowLayoutPanelFilters
			// 
			this.flowLayoutPanelFilters.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.flowLayoutPanelFilters.Dock = System.Windows.Forms.DockStyle.Left;
			this.flowLayoutPanelFilters.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
			this.flowLayoutPanelFilters.Location = new System.Drawing.Point(0, 72);
			this.flowLayoutPanelFilters.Name = "flowLayoutPanelFilters";
			this.flowLayoutPanelFilters.Size = new System.Drawing.Size(170, 208);
			this.flowLayoutPanelFilters.TabIndex = 2;
			// 
			// panelResult
			// 
			this.panelResult.AutoScroll = true;
			this.panelResult.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.panelResult.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelResult.Location = new System.Drawing.Point(170, 72);
			this.panelResult.Name = "panelResult";
			this.panelResult.Size = new System.Drawing.Size(422, 208);
			this.panelResult.TabIndex = 3;
			// 
			// FormGlobalSearch
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.ClientSize = new System.Drawing.Size(592, 366);
			this.Name = "FormGlobalSearch";
			this.Text = "GlobalSearchWindow";
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
			this.panelHeader.ResumeLayout(false);
			this.panelHeader.PerformLayout();
			this.panelMain.ResumeLayout(false);
			this.panelUserControl.ResumeLayout(false);
			this.panelSearch.ResumeLayout(false);
			this.panelSearch.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

        }
        #endregion
        #endregion

    }
}

/*
 * Shows a cash-desk shift's history in a grouped grid and turns the user's clicks and keys into
 * calls on an IShiftHistoryWindowManager. The manager supplies the data table, the action pad, the
 * filters, the enabled actions and the touch-screen flag, and tells the form about changes through
 * PropertyChanged and the ObjectTable events. Rows are grouped by TransactionCode, and custom
 * drawing replaces status and type values with icons. Focus, filter, detail and delete actions are
 * sent back to the manager as transaction or operation identifiers, taken from the focused group's
 * first child or from the first selected row. Refreshes run between ObjectTableRefreshing and
 * ObjectTableRefreshed, which save and then restore the focus and expansion state.
 */
using System;
using System.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer {

    public partial class FormShiftHistory : TorvoZo.Windows.Forms.SecondaryWindowForm {

        #region -- enums ------------------------------------------------------------

        /// <summary>
        /// Each value is cast to int and used as a text id inside _cLocalizationDomain, so
        /// inserting or reordering members changes which localized text every later member gets.
        /// </summary>
        private enum LocalizationEnum {
            Transaction,
            OperationDetail,
            TransactionDetail,
            FilterToolStripSplitButton,
            ResetFilterToolStripMenuItem,
            OperationDelete,
            TransactionDelete,
            ExpandCollapseToolStripButton,
            ExpandAllToolStripMenuItem,
            CollapseAllToolStripMenuItem
        }

        #endregion

        #region -- constants --------------------------------------------------------

        /// <summary>
        /// Passed to GetLocalizedText as the domain for all of this form's texts; LocalizationEnum
        /// supplies the number inside it.
        /// </summary>
        private const int _cLocalizationDomain = 7;
        /// <summary>
        /// Sentinel stored in _focusedRowHandle before any refresh has happened;
        /// gridView_FocusedRowChanged skips forwarding focus to the manager while the focused
        /// handle equals it.
        /// </summary>
        private const int _cWrongSelectedRowIndex = -999999;
        /// <summary>
        /// Separator inside TransactionLabel values. gridView_CustomColumnDisplayText shows only
        /// the text after its first occurrence.
        /// </summary>
        private const string _cTransactionSplitter = " #@# ";

        #endregion

        #region -- fields: native ---------------------------------------------------

        // components
        System.Data.DataTable _objectTable;
        /// <summary>
        /// Empty table owned by this form and bound until the manager supplies its own table;
        /// Dispose releases it.
        /// </summary>
        System.Data.DataTable _initialObjectTable = new System.Data.DataTable();
        /// <summary>
        /// The filter menu item last applied. Null means the reset state, which
        /// filterToolStripSplitButton_ButtonClick replays as a reset.
        /// </summary>
        System.Windows.Forms.ToolStripItem _currentMenuItem;
        /// <summary>
        /// Snapshot taken in Manager_ObjectTableRefreshing of whether the group row with handle -1
        /// (the first group row) was expanded.
        /// </summary>
        bool _firstGroupIsExpanded;
        /// <summary>
        /// False only between ObjectTableRefreshing and ObjectTableRefreshed; while false, focus
        /// changes caused by the refresh are not reported to the manager.
        /// </summary>
        bool _objectTableRefreshed = true;
        /// <summary>
        /// Row count before a refresh. Manager_ObjectTableRefreshed compares it with the new count
        /// to decide between restoring the old view state and resetting it.
        /// </summary>
        int _rowsCount;
        /// <summary>
        /// Focused row handle saved before a refresh. It is written back only when the row count
        /// did not change.
        /// </summary>
        int _focusedRowHandle = _cWrongSelectedRowIndex;
        /// <summary>
        /// Filter menu items built at run time by SetFilterMenu; they are not owned by the designer
        /// container, so Dispose releases them from this list.
        /// </summary>
        System.Collections.Generic.List<System.Windows.Forms.ToolStripMenuItem> _createdToolStripMenuItem = new System.Collections.Generic.List<System.Windows.Forms.ToolStripMenuItem>();

        // images
        System.Drawing.Image _imgStatusPrint;
        /// <summary>
        /// Icons for the Status and Type cells. LoadIcons creates them during OnLoad at the grid
        /// row font height, and they stay null until then.
        /// </summary>
        System.Drawing.Image _imgTypeProduct;
        System.Drawing.Image _imgTypeProductCancelled;
        System.Drawing.Image _imgTypeKeycardTicket;
        System.Drawing.Image _imgTypeKeycardTicketCancelled;
        System.Drawing.Image _imgTypeBarcodeTicket;
        System.Drawing.Image _imgTypeBarcodeTicketCancelled;
        System.Drawing.Image _imgTypeSwatchTicket;
        System.Drawing.Image _imgTypeSwatchTicketCancelled;
        System.Drawing.Image _imgTypeMerchandise;
        System.Drawing.Image _imgTypeMerchandiseCancelled;
        System.Drawing.Image _imgTypePackage;
        System.Drawing.Image _imgTypePackageCancelled;
        System.Drawing.Image _imgTypePayment;

        // others
        TorvoZo.Windows.Forms.ActionPad _defaultEmptyActionPad;

        #endregion

        #region -- fields: extended -------------------------------------------------

        /// <summary>
        /// Backing field for Manager. Assign through the property, so that the event handlers move
        /// from the old manager to the new one.
        /// </summary>
        IShiftHistoryWindowManager _manager;

        #endregion

        #region -- construction -----------------------------------------------------

        /// <summary>
        /// Constructor. pManager must not be null: SetFilterMenu reads Manager.Filters right away.
        /// </summary>
        public FormShiftHistory(IShiftHistoryWindowManager pManager) {
            this.InitializeComponent();

            // Starts with the empty owned table, so Manager_PropertyChanged sees a different
            // reference when the manager's table arrives and performs a full rebind.
            _objectTable = _initialObjectTable;
            // Keeps the designer's pad so it can be put back whenever the manager has no
            // ShiftHistoryPad, and disposed at the end even if it was taken out of the panel.
            _defaultEmptyActionPad = this.actionPad;
            // Runs before any rows exist. ExpandAllGroups has nothing to expand, but the click
            // sets the toggle's Tag, and UpdateGridActions then switches it to
            // collapseAllToolStripMenuItem, because IsAllExpanded is true for zero rows.
            expandAllToolStripMenuItem.PerformClick();
            this.grid.DefaultImageDisplay = true;

            // Runs the setter, which subscribes to the manager and at once replays an
            // "AllProperties" change. Table, pad, touch mode and enabled actions are therefore
            // applied before the filter menu is built.
            this.Manager = pManager;

            SetFilterMenu();
            UpdateGridActions();
        }

        #endregion

        #region -- properties -------------------------------------------------------

        /// <summary>
        /// The setter unhooks from the current manager before replacing it and hooks into the new
        /// one afterwards. Setting it to null, as Dispose does, only unhooks: the second
        /// AddRemoveEventHandlers call returns early.
        /// </summary>
        public IShiftHistoryWindowManager Manager {
            get {
                return _manager;
            }
            set {
                this.AddRemoveEventHandlers(true);
                _manager = value;
                base.Manager = _manager;
                this.AddRemoveEventHandlers(false);
            }
        }

        #endregion

        #region -- methods ----------------------------------------------------------

        void AddRemoveEventHandlers(bool @remove) {
            if (Manager == null) return;

            if (remove) {
                Manager.PropertyChanged -= new System.ComponentModel.PropertyChangedEventHandler(Manager_PropertyChanged);
                Manager.SecondaryWindowRequired -= new TorvoZo.Windows.Forms.SecondaryWindowEventHandler(Manager_SecondaryWindowRequired);
                Manager.ObjectTableChanged -= new System.EventHandler(Manager_ObjectTableChanged);
                Manager.ObjectTableRefreshing -= new System.EventHandler(Manager_ObjectTableRefreshing);
                Manager.ObjectTableRefreshed -= new System.EventHandler(Manager_ObjectTableRefreshed);
            } else {
                Manager.PropertyChanged += new System.ComponentModel.PropertyChangedEventHandler(Manager_PropertyChanged);
                // The pseudo property name "AllProperties" makes every branch of
                // Manager_PropertyChanged run once, so the form takes on the new manager's whole
                // state without waiting for real change notifications.
                Manager_PropertyChanged(Manager, new System.ComponentModel.PropertyChangedEventArgs("AllProperties"));
                Manager.SecondaryWindowRequired += new TorvoZo.Windows.Forms.SecondaryWindowEventHandler(Manager_SecondaryWindowRequired);
                // The "AllProperties" replay above may already have subscribed ObjectTableChanged
                // at the table-swap step; removing one copy before adding keeps a single
                // subscription, so each table change rebuilds the columns only once.
                Manager.ObjectTableChanged -= new System.EventHandler(Manager_ObjectTableChanged);
                Manager.ObjectTableChanged += new System.EventHandler(Manager_ObjectTableChanged);
                Manager.ObjectTableRefreshing += new System.EventHandler(Manager_ObjectTableRefreshing);
                Manager.ObjectTableRefreshed += new System.EventHandler(Manager_ObjectTableRefreshed);
            }
        }

        /// <summary>
        /// Binds _objectTable and reshapes the columns the grid created from the table schema.
        /// Every column name used here must exist in the table, since each lookup result is used
        /// without a null check.
        /// </summary>
        void UpdateDisplayColumns() {
            grid.DataSource = _objectTable;
            DevExpress.XtraGrid.Columns.GridColumn gridColumn;

            // remove columns
            gridColumn = gridView.Columns["Filtered"];
            // Filtered, Qty and TransactionIdentifier drop out of the view, but
            // gridView_CustomDrawCell and the selection handlers still read their values through
            // GetRowCellValue, which goes to the row data, not to the visible columns.
            gridView.Columns.RemoveAt(gridView.Columns.IndexOf(gridColumn));
            gridColumn = gridView.Columns["Qty"];
            gridView.Columns.RemoveAt(gridView.Columns.IndexOf(gridColumn));
            gridColumn = gridView.Columns["B2BCustomer"];
            gridView.Columns.RemoveAt(gridView.Columns.IndexOf(gridColumn));
            gridColumn = gridView.Columns["TransactionIdentifier"];
            gridView.Columns.RemoveAt(gridView.Columns.IndexOf(gridColumn));

            // update column: TransactionLabel
            gridColumn = gridView.Columns["TransactionLabel"];
            // TransactionLabel is removed as a column, but the first group summary still
            // aggregates it with Max; the designer's GroupFormat "{2}" shows that summary text on
            // each group row.
            gridView.Columns.RemoveAt(gridView.Columns.IndexOf(gridColumn));
            gridColumn = gridView.Columns["TransactionCode"];
            // Groups rows by transaction, newest code first when codes sort that way. Group rows
            // get negative handles starting at -1, which the refresh and focus logic rely on.
            gridColumn.GroupIndex = 0;
            gridColumn.SortOrder = DevExpress.Data.ColumnSortOrder.Descending;
            gridView.GroupSummary[0].FieldName = "TransactionLabel";
            gridView.GroupSummary[0].DisplayFormat = "{0}";
            gridView.GroupSummary[0].SummaryType = DevExpress.Data.SummaryItemType.Max;

            // update column: InternalRef
            gridColumn = gridView.Columns["InternalRef"];
            // Zero width keeps the column out of sight, while its ascending sort still orders the
            // operations inside each transaction; gridView_CustomDrawCell blanks its text as well.
            gridColumn.Width = 0;
            gridColumn.SortOrder = DevExpress.Data.ColumnSortOrder.Ascending;
            gridColumn.OptionsColumn.FixedWidth = true;

            // update column: Identifier
            gridColumn = gridView.Columns["Identifier"];
            // Identifier leaves the view but is still read for detail, delete and focus reporting.
            gridView.Columns.RemoveAt(gridView.Columns.IndexOf(gridColumn));

            // update column: Status
            gridColumn = gridView.Columns["Status"];
            // Narrow fixed width for the status icon; gridView_CustomDrawCell replaces the text of
            // this column with an image.
            gridColumn.Width = 16;
            gridColumn.OptionsColumn.FixedWidth = true;
            gridColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center;
            gridColumn.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center;

            // update column: Quantity
            gridColumn = gridView.Columns["Quantity"];
            gridColumn.Width = 55;
            gridColumn.OptionsColumn.FixedWidth = true;
            gridColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center;
            gridColumn.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center;

            // update column: Type
            gridColumn = gridView.Columns["Type"];
            // Fixed width for the type icon drawn by gridView_CustomDrawCell.
            gridColumn.Width = 20;
            gridColumn.OptionsColumn.FixedWidth = true;
            gridColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center;
            gridColumn.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center;

            // update column: OperationData
            gridColumn = gridView.Columns["OperationData"];
            // Only OperationData has no fixed width, so it takes up whatever width the other
            // columns leave.
            gridColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Default;
            gridColumn.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center;

            // update column: UnitPrice
            gridColumn = gridView.Columns["UnitPrice"];
            // Far alignment right-aligns the prices, which gridView_CustomDrawCell formats through
            // the manager.
            gridColumn.Width = 70;
            gridColumn.OptionsColumn.FixedWidth = true;
            gridColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            gridColumn.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center;

            // update column: Price
            gridColumn = gridView.Columns["Price"];
            gridColumn.Width = 75;
            gridColumn.OptionsColumn.FixedWidth = true;
            gridColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            gridColumn.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center;

            // remove hidden columns
            gridColumn = gridView.Columns["Amount"];
            // Amount is removed last, after its value was available for the quantity sign logic;
            // it is still read from row data while drawing.
            gridView.Columns.RemoveAt(gridView.Columns.IndexOf(gridColumn));
        }

        #endregion

        #region -- event handling: window -------------------------------------------

        /// <summary>
        /// Copies the form's DialogResult to the manager after the base closing logic has run; the
        /// close button's result is Cancel unless something else sets it.
        /// </summary>
        protected override void OnClosing(System.ComponentModel.CancelEventArgs e) {
            base.OnClosing(e);
            if (Manager != null) Manager.DialogResult = this.DialogResult; // set dialog result from form to manager
        }

        /// <summary>
        /// Icons and texts are loaded at load time, not in the constructor, and the design surface
        /// skips them.
        /// </summary>
        protected override void OnLoad(System.EventArgs args) {
            base.OnLoad(args);
            if (this.DesignMode) return;
            this.LoadIcons();
            this.LoadMessages();
        }

        #endregion

        #region -- event handling: manager ------------------------------------------

        /// <summary>
        /// Handles one property per branch, or all of them for "AllProperties". Branches are
        /// independent, so one notification may update the table, the pad, touch mode and button
        /// states in turn.
        /// </summary>
        void Manager_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e) {
            if (Manager == null) return;

            if (e.PropertyName == "ObjectTable" || e.PropertyName == "AllProperties") {
                System.Data.DataTable table = Manager.ObjectTable;
                // Rebinding happens only when the reference differs; a manager raising ObjectTable
                // again with the same table leaves the grid untouched.
                if (table != _objectTable) {
                    // The grid and view updates are opened here and closed below in reverse order,
                    // so the clear, the swap and the column rebuild repaint only once.
                    gridView.BeginUpdate();
                    gridView.BeginDataUpdate();
                    grid.BeginUpdate();

                    if (_objectTable != null) {
                        // The rows of the previous table object are erased in place before the
                        // reference is replaced. BeginLoadData and EndLoadData bracket the clear
                        // to suspend notifications and constraints.
                        _objectTable.BeginLoadData();

                        // erase existing data
                        _objectTable.Rows.Clear();
                        _objectTable.EndLoadData();
                    }

                    // The ObjectTableChanged subscription follows whether a table is present: it
                    // is dropped for the old table and added again only for a non-null new one,
                    // which is then loaded at once through Manager_ObjectTableChanged.
                    if (_objectTable != null) Manager.ObjectTableChanged -= new System.EventHandler(Manager_ObjectTableChanged);
                    _objectTable = table;
                    if (_objectTable != null) {
                        Manager.ObjectTableChanged += new System.EventHandler(Manager_ObjectTableChanged);
                        this.Manager_ObjectTableChanged(_objectTable, System.EventArgs.Empty);
                    }

                    grid.EndUpdate();
                    gridView.EndDataUpdate();
                    gridView.EndUpdate();

                    // Gives the grid input focus, so arrow keys act on the rows at once.
                    grid.Select();
                }
            }
            if (e.PropertyName == "ShiftHistoryPad" || e.PropertyName == "AllProperties") {
                // The panel holds exactly one pad: the manager's pad, filling the panel, or the
                // form's default pad when the manager offers none.
                this.panelActionPad.Controls.Clear();
                TorvoZo.Windows.Forms.ActionPad actionPad = Manager.ShiftHistoryPad;
                if (actionPad != null) {
                    actionPad.Dock = System.Windows.Forms.DockStyle.Fill;
                    this.panelActionPad.Controls.Add(actionPad);
                } else {
                    this.panelActionPad.Controls.Add(_defaultEmptyActionPad);
                }
            }
            if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties") {
                if (Manager.UseTouchScreenExtension == true) {
                    // Touch mode attaches an extension to both the grid, with the shared GridPad,
                    // and the button strip; turning it off detaches both, and Dispose detaches
                    // them again.
                    TorvoZo.Windows.Forms.TouchScreenExtension.Add(this.grid, Torvozo.PresentationLayer.PresentationLayerHelper.GridPad);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Add(this.toolStripShift);
                } else {
                    TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.grid);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.toolStripShift);
                }
            }
            if (e.PropertyName == "EnabledActions" || e.PropertyName == "AllProperties") {
                EnabledActions4ShiftHistoryWindowEnum actions = Manager.EnabledActions;
                // Delete and detail need both the manager's flag and at least one visible row;
                // filtering needs only the flag. UpdateGridActions later sets detail enablement
                // from the row count alone, so its next call overrides this flag.
                this.deleteToolStripButton.Enabled = (actions & EnabledActions4ShiftHistoryWindowEnum.Cancel) != 0 && this.gridView.RowCount > 0;
                this.detailToolStripButton.Enabled = (actions & EnabledActions4ShiftHistoryWindowEnum.ViewOperation) != 0 && this.gridView.RowCount > 0;
                this.filterToolStripSplitButton.Enabled = (actions & EnabledActions4ShiftHistoryWindowEnum.FilterTransaction) != 0;
            }
        }

        void Manager_SecondaryWindowRequired(object sender, TorvoZo.Windows.Forms.SecondaryWindowEventArgs e) {
            // Opening of secondary windows is left to HelperClass, with this form passed along.
            HelperClass.OnWindowRequired(this, e);
        }

        /// <summary>
        /// Rebinds to the manager's current table and rebuilds the column layout, since a new table
        /// brings newly generated columns. UpdateDisplayColumns then binds _objectTable, so the
        /// table in that field is the one finally shown. Without a manager, the grid is unbound and
        /// refreshed empty.
        /// </summary>
        void Manager_ObjectTableChanged(object sender, System.EventArgs e) {
            if (Manager != null) {
                grid.DataSource = Manager.ObjectTable;
                UpdateDisplayColumns();
            } else {
                grid.DataSource = null;
                grid.RefreshDataSource();
            }
        }

        /// <summary>
        /// Must be paired with Manager_ObjectTableRefreshed: the grid and view updates opened here
        /// are closed only there.
        /// </summary>
        void Manager_ObjectTableRefreshing(object sender, System.EventArgs e) {
            _objectTableRefreshed = false;

            _rowsCount = _objectTable.Rows.Count;
            // Handle -1 is the first group row; only its expansion state is kept across a refresh.
            _firstGroupIsExpanded = gridView.GetRowExpanded(-1);
            _focusedRowHandle = gridView.FocusedRowHandle;

            gridView.BeginUpdate();
            gridView.BeginDataUpdate();
            grid.BeginUpdate();
        }

        /// <summary>
        /// Closes the updates opened in Manager_ObjectTableRefreshing, then restores or resets the
        /// view. Example: 12 rows before and 12 after keeps the focused handle and the first
        /// group's state; 12 before and 13 after focuses handle -1 and collapses all groups.
        /// </summary>
        void Manager_ObjectTableRefreshed(object sender, System.EventArgs e) {
            _objectTableRefreshed = true;

            grid.EndUpdate();
            gridView.EndDataUpdate();
            gridView.EndUpdate();

            grid.Select();

            // The restore depends on the row count alone; a refresh that replaces rows but keeps
            // the count restores a handle that may now point at a different row.
            if (_rowsCount == _objectTable.Rows.Count) {
                gridView.FocusedRowHandle = _focusedRowHandle;
                if (_firstGroupIsExpanded) {
                    gridView.ExpandGroupRow(-1);
                } else {
                    gridView.CollapseGroupRow(-1);
                }
            } else {
                gridView.FocusedRowHandle = -1;
                // Collapsing also sets the toggle Tag and updates the toolbar through
                // UpdateGridActions.
                CollapseAllToolStripMenuItem_Click(this, EventArgs.Empty);
            }
        }

        #endregion

        #region -- methods: localization helpers ------------------------------------

        /// <summary>
        /// Replaces the designer images with shared resources. The toolbar uses 32x32 icons, while
        /// the grid icons are square at the row font height so that they fit one text row.
        /// </summary>
        void LoadIcons() {
            this.filterToolStripSplitButton.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Filter", 32, 32);
            this.resetFilterToolStripMenuItem.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Filter-Delete", 32, 32);
            this.deleteToolStripButton.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Delete", 32, 32); ;
            this.detailToolStripButton.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Document-View", 32, 32);
            // The toggle starts with the collapse icon; the next UpdateGridActions call replaces
            // it with the image of whichever menu item its Tag points to.
            this.expandCollapseToolStripButton.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.CollapseAll", 32, 32);
            this.expandAllToolStripMenuItem.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.ExpandAll", 32, 32);
            this.collapseAllToolStripMenuItem.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.CollapseAll", 32, 32);

            // These images are later handed to cells in gridView_CustomDrawCell and freed in
            // Dispose.
            _imgStatusPrint = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.CodingUnit", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypeProduct = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Product", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypeProductCancelled = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Product-Delete", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypeKeycardTicket = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Keycard", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypeKeycardTicketCancelled = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Keycard-Delete", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypeBarcodeTicket = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Barcode", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypeBarcodeTicketCancelled = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Barcode-Delete", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypeSwatchTicket = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Swatch", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypeSwatchTicketCancelled = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Swatch-Delete", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypeMerchandise = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Merchandise", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypeMerchandiseCancelled = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Merchandise-Delete", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypePackage = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Package", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypePackageCancelled = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Package-Delete", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
            _imgTypePayment = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Payment", gridView.Appearance.Row.Font.Height, gridView.Appearance.Row.Font.Height);
        }

        /// <summary>
        /// Sets only tooltips and menu texts; the detail and delete tooltips depend on the focused
        /// row and come from UpdateGridActions.
        /// </summary>
        void LoadMessages() {
            this.filterToolStripSplitButton.ToolTipText = FindMessage(LocalizationEnum.FilterToolStripSplitButton);
            this.resetFilterToolStripMenuItem.ToolTipText = FindMessage(LocalizationEnum.ResetFilterToolStripMenuItem);
            this.expandCollapseToolStripButton.ToolTipText = FindMessage(LocalizationEnum.ExpandCollapseToolStripButton);
            this.resetFilterToolStripMenuItem.Text = FindMessage(LocalizationEnum.ResetFilterToolStripMenuItem);
            this.expandAllToolStripMenuItem.Text = FindMessage(LocalizationEnum.ExpandAllToolStripMenuItem);
            this.collapseAllToolStripMenuItem.Text = FindMessage(LocalizationEnum.CollapseAllToolStripMenuItem);
        }

        /// <summary>
        /// Static lookup: the enum member's integer value inside _cLocalizationDomain in the file
        /// named by MyLocalization.MdbFileName.
        /// </summary>
        static string FindMessage(LocalizationEnum localizationNumber) {
            return Internationalization.LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        #endregion

        #region -- methods: user_events  --------------------------------------------

        /// <summary>
        /// Adds one menu item per manager filter below the reset item. The Filter object goes into
        /// Tag, which is how filterToolStripSplitButton_DropDownItemClicked tells filter items from
        /// the tagless reset item.
        /// </summary>
        void SetFilterMenu() {
            System.Windows.Forms.ToolStripMenuItem menuItem = null;

            foreach (Filter filter in Manager.Filters) {
                menuItem = new System.Windows.Forms.ToolStripMenuItem();
                menuItem.Text = filter.FilterName.Text;
                menuItem.Image = filter.FilterPicture;
                menuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
                menuItem.Tag = filter;
                _createdToolStripMenuItem.Add(menuItem);
                filterToolStripSplitButton.DropDownItems.Add(menuItem);
            }
            // Shows the reset state at start. In OnLoad, LoadIcons and LoadMessages run later and
            // overwrite the button image and tooltip with the plain filter icon and text.
            filterToolStripSplitButton.Image = resetFilterToolStripMenuItem.Image;
            filterToolStripSplitButton.ToolTipText = resetFilterToolStripMenuItem.ToolTipText;

            _currentMenuItem = null;
            // Subscribed here rather than in the designer, and removed again in Dispose.
            filterToolStripSplitButton.DropDownItemClicked += new ToolStripItemClickedEventHandler(filterToolStripSplitButton_DropDownItemClicked);
        }

        /// <summary>
        /// A tagged item applies its filter and becomes the button's face and the remembered
        /// choice. Anything untagged, including resetFilterToolStripMenuItem, resets the filter and
        /// clears the choice.
        /// </summary>
        void filterToolStripSplitButton_DropDownItemClicked(object sender, System.Windows.Forms.ToolStripItemClickedEventArgs e) {
            if (e.ClickedItem.Tag != null) {
                filterToolStripSplitButton.Image = ((Filter)e.ClickedItem.Tag).FilterPicture;
                filterToolStripSplitButton.ToolTipText = e.ClickedItem.Text;
                _currentMenuItem = e.ClickedItem;
                Manager.ShowFilter(((Filter)e.ClickedItem.Tag).Identifier);
            } else {
                filterToolStripSplitButton.Image = resetFilterToolStripMenuItem.Image;
                filterToolStripSplitButton.ToolTipText = resetFilterToolStripMenuItem.ToolTipText;
                _currentMenuItem = null;
                Manager.ResetFilter();
            }
        }

        /// <summary>
        /// Clicking the main part of the split button repeats the last choice by feeding a
        /// synthetic click for that item into the drop-down handler.
        /// </summary>
        void filterToolStripSplitButton_ButtonClick(object sender, EventArgs e) {
            if (_currentMenuItem == null) {
                filterToolStripSplitButton_DropDownItemClicked(this, new ToolStripItemClickedEventArgs(resetFilterToolStripMenuItem));
            } else {
                filterToolStripSplitButton_DropDownItemClicked(this, new ToolStripItemClickedEventArgs(_currentMenuItem));
            }
        }

        /// <summary>
        /// A group row resolves to its transaction through the first child row, and an empty
        /// identifier sends nothing. A data row sends the first selected row's transaction and
        /// operation identifiers, so at least one row must be selected.
        /// </summary>
        void detailToolStripButton_Click(object sender, EventArgs e) {
            if (gridView.IsGroupRow(gridView.FocusedRowHandle)) {
                string transactionIdentifier = (string)gridView.GetRowCellValue(gridView.GetChildRowHandle(gridView.FocusedRowHandle, 0), "TransactionIdentifier");
                if (transactionIdentifier != null && transactionIdentifier.Length > 0) {
                    Manager.ShowTransactionDetails(transactionIdentifier);
                }
            } else {
                string transactionIdentifier = (string)gridView.GetRowCellValue(gridView.GetSelectedRows()[0], "TransactionIdentifier");
                string operationIdentifier = (string)gridView.GetRowCellValue(gridView.GetSelectedRows()[0], "Identifier");
                Manager.ShowOperationDetails(transactionIdentifier, operationIdentifier);
            }
        }

        /// <summary>
        /// Also receives the grid view's KeyDown through Control_KeyDown. Up and Down move the
        /// focus one row and refresh the toolbar; Left and Right are marked handled without any
        /// action.
        /// </summary>
        protected override void OnKeyDown(System.Windows.Forms.KeyEventArgs e) {
            base.OnKeyDown(e);
            if (e.Handled == false) {
                switch (e.KeyCode) {
                    case System.Windows.Forms.Keys.Up:
                        gridView.MovePrev();
                        UpdateGridActions();
                        e.Handled = true;
                        break;
                    case System.Windows.Forms.Keys.Down:
                        gridView.MoveNext();
                        UpdateGridActions();
                        e.Handled = true;
                        break;
                    case System.Windows.Forms.Keys.Right:
                        e.Handled = true;
                        break;
                    case System.Windows.Forms.Keys.Left:
                        e.Handled = true;
                        break;
                }
            }
        }

        /// <summary>
        /// Key presses the base form leaves unhandled go to the manager.
        /// </summary>
        protected override void OnKeyPress(System.Windows.Forms.KeyPressEventArgs e) {
            base.OnKeyPress(e);
            if (e.Handled == false) {
                if (Manager != null) Manager.ProcessKeyPress(e);
            }
        }

        void GridView_GroupRowExpandedCollpased(object sender, DevExpress.XtraGrid.Views.Base.RowEventArgs e) {
            this.UpdateGridActions();
        }

        /// <summary>
        /// Walks only visible rows. A single collapsed group row makes the result false.
        /// </summary>
        bool IsAllExpanded() {
            // With zero rows the loop never runs and the result is true, which is why an empty
            // grid leaves the toggle pointing at collapse.
            for (int visibleRowIndex=0; visibleRowIndex<gridView.RowCount; visibleRowIndex++) {
                if (gridView.IsGroupRow(gridView.GetVisibleRowHandle(visibleRowIndex)) && !gridView.GetRowExpanded(gridView.GetVisibleRowHandle(visibleRowIndex))) {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Recomputes the toolbar from the grid. A focused data row (handle &gt;= 0) gives
        /// operation tooltips; a group row or no row gives transaction tooltips. The
        /// expand/collapse toggle is pointed at the action that reverses the current state.
        /// </summary>
        void UpdateGridActions() {
            detailToolStripButton.Enabled = gridView.RowCount > 0;
            if (gridView.RowCount > 0 && gridView.FocusedRowHandle >= 0) {
                detailToolStripButton.ToolTipText = FindMessage(LocalizationEnum.OperationDetail);
                deleteToolStripButton.ToolTipText = FindMessage(LocalizationEnum.OperationDelete);
            } else {
                detailToolStripButton.ToolTipText = FindMessage(LocalizationEnum.TransactionDetail);
                deleteToolStripButton.ToolTipText = FindMessage(LocalizationEnum.TransactionDelete);
            }
            expandCollapseToolStripButton.Enabled = gridView.RowCount > 0;
            // Once a Tag has been set, it is recomputed from the actual state. Example: after the
            // user expands the last collapsed group, IsAllExpanded is true, so the Tag becomes
            // collapseAllToolStripMenuItem and the button shows that item's image and text.
            if (expandCollapseToolStripButton.Tag == expandAllToolStripMenuItem || expandCollapseToolStripButton.Tag == collapseAllToolStripMenuItem) {
                if (IsAllExpanded()) {
                    expandCollapseToolStripButton.Tag = collapseAllToolStripMenuItem;
                } else {
                    expandCollapseToolStripButton.Tag = expandAllToolStripMenuItem;
                }
            }
            if (expandCollapseToolStripButton.Tag is System.Windows.Forms.ToolStripMenuItem) {
                System.Windows.Forms.ToolStripMenuItem menuItem = ((System.Windows.Forms.ToolStripMenuItem)expandCollapseToolStripButton.Tag);
                expandCollapseToolStripButton.Image = menuItem.Image;
                expandCollapseToolStripButton.ToolTipText = menuItem.Text;
            }
        }

        /// <summary>
        /// Expanding sets the Tag only as a marker; UpdateGridActions then flips it to the opposite
        /// action based on the real state.
        /// </summary>
        void ExpandAllToolStripMenuItem_Click(object sender, EventArgs e) {
            gridView.ExpandAllGroups();
            expandCollapseToolStripButton.Tag = expandAllToolStripMenuItem;
            UpdateGridActions();
        }

        void CollapseAllToolStripMenuItem_Click(object sender, EventArgs e) {
            gridView.CollapseAllGroups();
            expandCollapseToolStripButton.Tag = collapseAllToolStripMenuItem;
            UpdateGridActions();
        }

        /// <summary>
        /// The main part of the toggle replays the menu item held in Tag, which UpdateGridActions
        /// keeps set to the opposite of the current state.
        /// </summary>
        void ExpandCollapseToolStripButton_ButtonClick(object sender, EventArgs e) {
            if (expandCollapseToolStripButton.Tag is System.Windows.Forms.ToolStripMenuItem) {
                ((System.Windows.Forms.ToolStripMenuItem)expandCollapseToolStripButton.Tag).PerformClick();
            }
        }

        /// <summary>
        /// Routes the grid view's key events into the form's key logic with the same event
        /// arguments, so a Handled flag set there is seen by the view.
        /// </summary>
        void Control_KeyDown(object sender, KeyEventArgs e) {
            this.OnKeyDown(e);
        }

        /// <summary>
        /// Changes text, images, colour and font per cell, always with e.Handled false, so the grid
        /// still paints the cell itself. Type is read once as a byte, with 0 for DBNull; column
        /// values must have exactly the types in the casts.
        /// </summary>
        void gridView_CustomDrawCell(object sender, DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs e) {
            byte operationType = 0;

            if (gridView.GetRowCellValue(e.RowHandle, "Type") is System.DBNull == false)
                operationType = (byte)gridView.GetRowCellValue(e.RowHandle, "Type");

            // Blanks the InternalRef text, so the column only orders the rows.
            if (e.Column == gridView.Columns["InternalRef"]) {
                e.Appearance.BeginUpdate();
                e.DisplayText = String.Empty;
                e.Appearance.EndUpdate();
                e.Handled = false;
            } else if (e.Column == gridView.Columns["Status"]) {
                if (gridView.GetRowCellValue(e.RowHandle, "Status") is System.DBNull == false) {
                    short status = (short)gridView.GetRowCellValue(e.RowHandle, "Status");
                    e.Appearance.BeginUpdate();
                    e.DisplayText = String.Empty;
                    // Status values above zero show the print icon; zero, negatives and DBNull
                    // leave the cell blank.
                    if (status > 0) {
                        e.CellValue = _imgStatusPrint;
                    }
                    e.Appearance.EndUpdate();
                    e.Handled = false;
                }
            } else if (e.Column == gridView.Columns["Type"]) {
                if (gridView.GetRowCellValue(e.RowHandle, "Type") is System.DBNull == false) {
                    e.Appearance.BeginUpdate();
                    e.DisplayText = String.Empty;
                    // Maps each listed Type value to an icon; values that are not listed leave the
                    // cell blank.
                    if (operationType == 0 || operationType == 8) {
                        e.CellValue = _imgTypeProduct;
                    } else if (operationType == 2 || operationType == 3) {
                        e.CellValue = _imgTypePayment;
                    } else if (operationType == 4 || operationType == 11) {    // Cancellation of the value added product
                        e.CellValue = _imgTypeProductCancelled;
                    } else if (operationType == 20) {
                        e.CellValue = _imgTypeKeycardTicket;
                    } else if (operationType == 21) {
                        e.CellValue = _imgTypeKeycardTicketCancelled;
                    } else if (operationType == 22) {
                        e.CellValue = _imgTypeBarcodeTicket;
                    } else if (operationType == 23) {
                        e.CellValue = _imgTypeBarcodeTicketCancelled;
                    } else if (operationType == 24) {
                        e.CellValue = _imgTypeSwatchTicket;
                    } else if (operationType == 25) {
                        e.CellValue = _imgTypeSwatchTicketCancelled;
                    } else if (operationType == 26) {
                        e.CellValue = _imgTypeMerchandise;
                    } else if (operationType == 27) {
                        e.CellValue = _imgTypeMerchandiseCancelled;
                    } else if (operationType == 28) {
                        e.CellValue = _imgTypePackage;
                    } else if (operationType == 29) {
                        e.CellValue = _imgTypePackageCancelled;
                    }
                    e.Appearance.EndUpdate();
                    e.Handled = false;
                }
            } else if (e.Column == gridView.Columns["Quantity"] || e.Column == gridView.Columns["OperationData"] || e.Column == gridView.Columns["UnitPrice"] || e.Column == gridView.Columns["Price"]) {
                // A non-zero Filtered value paints the text columns in the highlight colour.
                if (gridView.GetRowCellValue(e.RowHandle, "Filtered") is System.DBNull == false) {
                    e.Appearance.BeginUpdate();
                    if ((int)gridView.GetRowCellValue(e.RowHandle, "Filtered") != 0) e.Appearance.ForeColor = TorvoZo.Drawing.Colors.MelonYellow;
                    e.Appearance.EndUpdate();
                    e.Handled = false;
                }
                if (e.Column == gridView.Columns["Quantity"]) {
                    if (gridView.GetRowCellValue(e.RowHandle, "Status") is System.DBNull == false) {
                        short status = (short)gridView.GetRowCellValue(e.RowHandle, "Status");
                        double amount = (double)gridView.GetRowCellValue(e.RowHandle, "Amount");
                        e.Appearance.BeginUpdate();
                        // For status -2 the quantity is rebuilt from Qty. For types 4, 11, 10 and
                        // 12 it shows the absolute value, with its sign taken from Amount: Qty -3
                        // with Amount -12.5 shows "3", and with Amount 12.5 shows "-3". Other
                        // types show Qty as stored.
                        if (status == -2) {
                            string absolute = Math.Abs((short)gridView.GetRowCellValue(e.RowHandle, "Qty")).ToString();
                            if (operationType == 4 || operationType == 11 || operationType == 10 || operationType == 12) { // Cancellation of the value added product
                                if (amount < 0) e.DisplayText = absolute; else e.DisplayText = "-" + absolute;
                            } else {
                                e.DisplayText = ((short)gridView.GetRowCellValue(e.RowHandle, "Qty")).ToString();
                            }
                        }
                        // Types 8, 9, 11 and 12 get the italic underlined font in every text
                        // column. A DBNull Type reads as 0 and is never styled this way.
                        if (operationType == 8 || operationType == 9 || operationType == 11 || operationType == 12) e.Appearance.Font = Torvozo.PresentationLayer.PresentationLayerHelper.cFont_Family8ItalicUnderline;
                        e.Appearance.EndUpdate();
                        e.Handled = false;
                    }
                } else if (e.Column == gridView.Columns["UnitPrice"]) {
                    if (gridView.GetRowCellValue(e.RowHandle, "UnitPrice") is System.DBNull == false) {
                        e.Appearance.BeginUpdate();
                        double unitPrice = (double)gridView.GetRowCellValue(e.RowHandle, "UnitPrice");
                        // The double goes through its string form into a decimal before the
                        // manager formats it; 2.5 becomes "2.5" and then 2.5m, both steps under
                        // the current culture.
                        e.DisplayText = Manager.FormatUnitPrice(decimal.Parse(unitPrice.ToString()));
                        if (operationType == 8 || operationType == 9 || operationType == 11 || operationType == 12) e.Appearance.Font = Torvozo.PresentationLayer.PresentationLayerHelper.cFont_Family8ItalicUnderline;
                        e.Appearance.EndUpdate();
                        e.Handled = false;
                    }
                } else {
                    if (operationType == 8 || operationType == 9 || operationType == 11 || operationType == 12) {
                        e.Appearance.BeginUpdate();
                        e.Appearance.Font = Torvozo.PresentationLayer.PresentationLayerHelper.cFont_Family8ItalicUnderline;
                        e.Appearance.EndUpdate();
                        e.Handled = false;
                    }
                }
            }
        }

        /// <summary>
        /// Reports the new selection to the manager, but only outside a refresh and when the focus
        /// is not the sentinel. A group row sends its transaction with no operation and marks it
        /// not cancellable. A data row is cancellable unless its Type is 2 or 3, the values drawn
        /// with the payment icon.
        /// </summary>
        void gridView_FocusedRowChanged(object sender, DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs e) {
            if (_objectTableRefreshed && (gridView.FocusedRowHandle != _cWrongSelectedRowIndex)) {
                if (gridView.IsGroupRow(gridView.FocusedRowHandle)) {
                    string transactionIdentifier = (string)gridView.GetRowCellValue(gridView.GetChildRowHandle(gridView.FocusedRowHandle, 0), "TransactionIdentifier");
                    Manager.UpdateSelectedOperation(transactionIdentifier, null, false);
                } else {
                    string transactionIdentifier = (string)gridView.GetFocusedRowCellValue("TransactionIdentifier");
                    string operationIdentifier = String.Empty;
                    bool operationIsCancellable = false;
                    // With no selected row the operation identifier stays empty and cancellable
                    // stays false.
                    if (gridView.GetSelectedRows().Length != 0) {
                        operationIdentifier = (string)gridView.GetRowCellValue(gridView.GetSelectedRows()[0], "Identifier");
                        // Type must hold a byte here; unlike the drawing code, a DBNull value is
                        // not checked for.
                        byte operationType = (byte)gridView.GetRowCellValue(gridView.GetSelectedRows()[0], "Type");
                        if (operationType == 2 || operationType == 3) {
                            operationIsCancellable = false;
                        } else {
                            operationIsCancellable = true;
                        }
                    }
                    Manager.UpdateSelectedOperation(transactionIdentifier, operationIdentifier, operationIsCancellable);
                }
            }
            // The toolbar is refreshed even when the manager was not notified.
            this.UpdateGridActions();
        }

        void gridView_CustomColumnDisplayText(object sender, DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs e) {
            if (e.Column == gridView.Columns["TransactionLabel"]) {
                string value = (string)e.Value;
                // Example: "0001 #@# Sale 12" gives IndexOf 4, plus 5 for the splitter, so the
                // text from index 9 on is shown: "Sale 12". Without a splitter, IndexOf returns -1
                // and the first four characters are dropped.
                e.DisplayText = value.Substring(value.IndexOf(_cTransactionSplitter) + _cTransactionSplitter.Length);
            }
        }

        /// <summary>
        /// A double-click opens details only when the detail button is enabled, so the same row
        /// rules apply as for the button.
        /// </summary>
        void grid_DoubleClick(object sender, EventArgs e) {
            if (this.detailToolStripButton.Enabled)
                detailToolStripButton_Click(sender, e);
            this.UpdateGridActions();
        }

        void grid_Click(object sender, EventArgs e) {
            this.UpdateGridActions();
        }

        /// <summary>
        /// A group row cancels its whole transaction, found through the first child and skipped
        /// when the identifier is empty; a data row cancels the first selected operation.
        /// </summary>
        void buttonDelete_Click(object sender, EventArgs e) {
            if (gridView.IsGroupRow(gridView.FocusedRowHandle)) {
                string transactionIdentifier = (string)gridView.GetRowCellValue(gridView.GetChildRowHandle(gridView.FocusedRowHandle, 0), "TransactionIdentifier");
                if (transactionIdentifier != null && transactionIdentifier.Length > 0) {
                    Manager.CancelTransaction(transactionIdentifier);
                }
            } else {
                Manager.CancelOperation((string)gridView.GetRowCellValue(gridView.GetSelectedRows()[0], "Identifier"));
            }
        }

        #endregion

        #region ---disposal --------------------------------------------------------

        /// <summary>
        /// Detaches from the touch extension, the filter menu and the manager first, then frees the
        /// icons, the owned table, the default pad, the group-row font and the grid view before the
        /// designer components.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing) {
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.grid);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.toolStripShift);
                if (_createdToolStripMenuItem.Count > 0) {
                    foreach (System.Windows.Forms.ToolStripMenuItem createdMenuItem in _createdToolStripMenuItem) {
                        createdMenuItem.Dispose();
                    }
                    _createdToolStripMenuItem.Clear();
                }
                this.filterToolStripSplitButton.DropDownItemClicked -= new ToolStripItemClickedEventHandler(filterToolStripSplitButton_DropDownItemClicked);
                if (Manager != null) {
                    Manager.ObjectTableChanged -= new System.EventHandler(Manager_ObjectTableChanged);
                    // Going through the setter detaches all manager handlers and clears
                    // base.Manager; with null, no new subscriptions are made.
                    Manager = null;
                }
                // dispose images
                if (_imgStatusPrint != null) {
                    _imgStatusPrint.Dispose(); _imgStatusPrint = null;
                }
                if (_imgTypeProduct != null) {
                    _imgTypeProduct.Dispose(); _imgTypeProduct = null;
                }
                if (_imgTypeProductCancelled != null) {
                    _imgTypeProductCancelled.Dispose(); _imgTypeProductCancelled = null;
                }
                if (_imgTypeKeycardTicket != null) {
                    _imgTypeKeycardTicket.Dispose(); _imgTypeKeycardTicket = null;
                }
                if (_imgTypeKeycardTicketCancelled != null) {
                    _imgTypeKeycardTicketCancelled.Dispose(); _imgTypeKeycardTicketCancelled = null;
                }
                if (_imgTypeBarcodeTicket != null) {
                    _imgTypeBarcodeTicket.Dispose(); _imgTypeBarcodeTicket = null;
                }
                if (_imgTypeBarcodeTicketCancelled != null) {
                    _imgTypeBarcodeTicketCancelled.Dispose(); _imgTypeBarcodeTicketCancelled = null;
                }
                if (_imgTypeSwatchTicket != null) {
                    _imgTypeSwatchTicket.Dispose(); _imgTypeSwatchTicket = null;
                }
                if (_imgTypeSwatchTicketCancelled != null) {
                    _imgTypeSwatchTicketCancelled.Dispose(); _imgTypeSwatchTicketCancelled = null;
                }
                if (_imgTypeMerchandise != null) {
                    _imgTypeMerchandise.Dispose(); _imgTypeMerchandise = null;
                }
                if (_imgTypeMerchandiseCancelled != null) {
                    _imgTypeMerchandiseCancelled.Dispose(); _imgTypeMerchandiseCancelled = null;
                }
                if (_imgTypePackage != null) {
                    _imgTypePackage.Dispose(); _imgTypePackage = null;
                }
                if (_imgTypePackageCancelled != null) {
                    _imgTypePackageCancelled.Dispose(); _imgTypePackageCancelled = null;
                }
                if (_imgTypePayment != null) {
                    _imgTypePayment.Dispose(); _imgTypePayment = null;
                }
                if (_initialObjectTable != null) {
                    _initialObjectTable.Dispose(); _initialObjectTable = null;
                }
                // Disposed explicitly, since a manager-supplied pad may have replaced it in the
                // panel, leaving it outside any container.
                if (_defaultEmptyActionPad != null) {
                    _defaultEmptyActionPad.Dispose(); _defaultEmptyActionPad = null;
                }
                // Frees the bold font the designer created for group rows; the disposal of the
                // view itself follows.
                if (gridView != null && gridView.Appearance.GroupRow.Font != null) gridView.Appearance.GroupRow.Font.Dispose();
                if (gridView != null) {
                    gridView.Dispose();
                    gridView = null;
                }
                if (components != null) {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #endregion

        #region -- inner classes ----------------------------------------------------

        class FormatProvider : System.IFormatProvider {
            public object GetFormat(Type formatType) {
                throw new Exception(Torvozo.Internationalization.LocalizedText.NotYetImplemented);
            }
        }

        #endregion
    }
}

/*
 * Shows the objects supplied by an IObjectPadManager in a DevExpress grid with an auto-filter row,
 * an optional report-sheet viewer and an advanced-filter selector, and lets the user open, add,
 * duplicate, delete, filter, sort, page, preview and print them. The manager holds the state:
 * assigning it hooks its change events and replays every handler to sync the grid. Focus,
 * selection and sort changes made in the grid are pushed back to the manager with the matching
 * handler unhooked for the moment, so they do not echo back. Filter values typed in the filter row
 * or picked in popup dialogs are only collected until OnApplyFilter sends them to the manager as
 * ColumnFilter arrays. Property sheets, report previews and wait cursors are tracked so they can
 * be restored or disposed in order, and the parent form's KeyPreview and AcceptButton are switched
 * off while a filter is pending so that Enter or F5 applies it.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.Text;
using System.Windows.Forms;
using System.Reflection;
using CrystalDecisions.CrystalReports.Engine;

using DevExpress.Utils;
using DevExpress.Utils.Drawing;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Container;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;

using TorvoZo.Resources;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// Control made for 1-n tables with a grid and a browser.
	/// </summary>
	[ToolboxBitmap(typeof(ObjectPadControl), "ObjectPad.ControlObjectPad.ico")]
    public class ObjectPadControl : UserControl
	{
		#region Constants

		/// <summary>
		/// Back colour for even grid rows and for the read-only string filter editor;
		/// gridView_CustomDrawCell copies each column editor's back colour onto the filter row, so
		/// read-only filter cells show in this grey.
		/// </summary>
		private static readonly Color _cLightGrey = Color.FromArgb(221,223,225);

		private const string _cFileName = "HtmlReport.htm";

		#endregion

		#region Private Fields

		/// <summary>
		/// Backing field for ObjectPadManager; nearly every method checks it for null, because the
		/// control can exist and be shown with no manager.
		/// </summary>
		private IObjectPadManager _objectPadManager = null;

		private Splitter splitterGrid = null;
		private Splitter splitterAdvancedFilter = null;
		private Panel panelBrowser = null;
		private Panel panelBrowserBorders = null;
		private Panel panelMain = null;
		private Panel panelObjectPad = null;
		private Panel panelGrid = null;
		private Panel panelGridBorders = null;
		private Panel panelGridHeader = null;
		private Panel panelNavigation = null;
		private Panel panelAdvancedFilter = null;
		private GroupBox groupBoxFilter = null;
		private OneToOneRelation oneToOneRelationFilter = null;
		private Label labelAdvancedFilter = null;
		private Label labelGridHeader = null;
		private Label labelPages = null;
		private Button buttonNext = null;
		private Button buttonLast = null;
		private Button buttonPrevious = null;
		private Button buttonFirst = null;
		private Grid grid = null;
		private MyGridView gridView = null;
		private ImageList imageListSortOrder = null;
		private ReportViewerControl reportViewer = null;
		private ToolStrip toolStrip = null;
		private ToolStripSplitButton buttonView = null;
		private ToolStripSeparator toolStripSeparator1 = null;
		private ToolStripButton buttonOpen = null;
		private ToolStripButton buttonAdd = null;
		private ToolStripSplitButton buttonAddSplit = null;
		private ToolStripButton buttonDuplicate = null;
		private ToolStripButton buttonDelete = null;
		private ToolStripSeparator toolStripSeparator2 = null;
		private ToolStripButton buttonUpdateAdditionalFilters = null;
		private ToolStripButton buttonApplyFilter = null;
		private ToolStripButton buttonResetFilter = null;
		private ToolStripSeparator toolStripSeparator3 = null;
		private ToolStripSplitButton buttonPreview = null;
		private ToolStripSplitButton buttonPrint = null;
		private ToolStripMenuItem menuItemViewGrid = null;
		private ToolStripMenuItem menuItemViewGridReportSheet = null;
		private ToolStripMenuItem menuItemViewGridAdvancedFilter = null;
		private ToolStripMenuItem menuItemPreviewGrid = null;
		private ToolStripMenuItem menuItemPreviewReportSheet = null;
		private ToolStripMenuItem menuItemPrintGrid = null;
		private ToolStripMenuItem menuItemPrintReportSheet = null;
		private ContextMenu contextMenuGrid = null;
		private IContainer components = null;
		/// <summary>
		/// Splitter positions kept so UpdateView can restore a panel after the grid-only view has
		/// collapsed it to MinSize; they are updated only when a splitter stops away from MinSize.
		/// </summary>
		private int _advancedFilterSplitterLastPosition = 0;
		private int _gridSplitterLastPosition = 0;
		/// <summary>
		/// True while the manager refreshes its table and while SelectedIdsChanged re-selects rows;
		/// during that time grid focus and selection events are not pushed back to the manager,
		/// because the grid is only mirroring it.
		/// </summary>
		private bool _dataIsRefreshing = false;
		/// <summary>
		/// Id whose report sheet the viewer currently shows; UpdateBrowser returns early when the
		/// focused id is this same reference, so the report is not reloaded for an unchanged focus.
		/// </summary>
		private object _browsedId = null;
		private DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit filterEditorStringReadOnly;
		private DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit filterEditorComboReadOnly;
		private DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit filterEditorCombo;
		private DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit filterEditorString;
		/// <summary>
		/// Makes UpdateDisplayColumns run once more on the first resize after the handle exists, in
		/// addition to the calls made whenever the table changes.
		/// </summary>
		private bool _displayColumnsDone = false;
		/// <summary>
		/// Parent form captured in OnParentChanged, together with its own KeyPreview and
		/// AcceptButton, so they can be given back when Apply is disabled, when the parent changes
		/// and in Dispose.
		/// </summary>
		private Form _parentForm = null;
		private bool _parentFormKeyPreview;
		private IButtonControl _parentFormAcceptButton;
		/// <summary>
		/// Set only once the filter-cell focus has been placed while the parent is the active form;
		/// until then ParentForm_Shown and OnVisibleChanged keep retrying.
		/// </summary>
		private bool _setColumnFocusDone = false;
		/// <summary>
		/// Static, so one snapshot form is shared by every instance; it is shown while a modal
		/// property sheet closes to move to the next or previous item.
		/// </summary>
		private static Form _formFocus = null;
		/// <summary>
		/// Popup filter dialog open for a column; ManageCurrentFilterDialog keeps its
		/// VisibleChanged handler hooked to whichever dialog is stored here.
		/// </summary>
		private FilterDialogBase _currentFilterDialog = null;
		/// <summary>
		/// Additional filters from the dialog or from the manager defaults; they are sent with the
		/// column filters only when AllowAdditionalFilters is set, and cleared on reset.
		/// </summary>
		private AdditionalFilter[] _lastAdditionalFilters = null;
        /// <summary>
        /// Records whether the manager offers an additional-filters control at all; the update
        /// button is enabled only when it does.
        /// </summary>
        private bool _existAdditionalFiltersControl = false;
		/// <summary>
		/// Last advanced filter seen by SelectedObjectChanged; Apply is enabled only when the
		/// selection really differs from it.
		/// </summary>
		private object _lastUsedAdvancedFilter = null;
		/// <summary>
		/// When set and Apply becomes disabled, UpdateObjectPadActions ends the pending
		/// ActiveFilter update once and clears the flag.
		/// </summary>
		private bool _activeFilterNeedUpdate = false;
        private System.Windows.Forms.MenuItem contextMenuItemSeperator1;
        private System.Windows.Forms.MenuItem contextMenuItemDuplicate;
        private System.Windows.Forms.MenuItem contextMenuItemAdd;
        private System.Windows.Forms.MenuItem contextMenuItemOpen;
        private System.Windows.Forms.MenuItem contextMenuItemDelete;
        private System.Windows.Forms.MenuItem contextMenuItemUpdateAdditionalFilters;
        private System.Windows.Forms.MenuItem contextMenuItemApplyFilter;
        private System.Windows.Forms.MenuItem contextMenuItemResetFilter;
        private System.Windows.Forms.MenuItem contextMenuItemSeparator2;
        private System.Windows.Forms.MenuItem contextMenuItemPrintGrid;

		#endregion

		#region Properties

		/// <summary>
		/// Gets or sets an instance of an object that implements ObjectPad.AbstractObjectPad.IObjectPadManager.
		/// </summary>
		[Browsable(false)]
		public IObjectPadManager ObjectPadManager
		{
			get { return _objectPadManager; }
            set
			{
				// Remove handlers from existing manager
				AddRemoveEventHandlers(true);
				// Runs before the new value is stored because AddRemoveEventHandlers reads the
				// property, so the old manager is unhooked; the Add drop-down is emptied so a null
				// manager leaves no stale type items.
				ManageButtonAddSplit(true, null, false);
				
				// Set value
				_objectPadManager = value;

				// Initialize controls
				if (this.ObjectPadManager != null)
				{
                    // The control is fetched only to learn whether one exists and is disposed at
                    // once; OnUpdateAdditionalFilters asks the manager for a new one each time.
                    using(Control CtrlAdditionalFiltersControl = ObjectPadManager.GetAdditionalFiltersControl())
                        _existAdditionalFiltersControl = CtrlAdditionalFiltersControl != null;
					InitializeAdditionalReports(ObjectPadManager.AdditionalReports);
					
					// If there is more than one type to be displayed, there is a dropdown button.
					this.ManageButtonAddSplit(true, null, false);
					// Cleared first so that when the manager handles no types the add tooltip and
					// context text stay empty.
					this.contextMenuItemAdd.Text = this.buttonAdd.ToolTipText = this.buttonAddSplit.ToolTipText = string.Empty;
					TypeDisplay[] types = this.ObjectPadManager.HandledTypes;
					if (types != null && types.Length > 0)
					{
						// One drop-down item per handled type, with only the first checked so
						// OnAdd creates that type by default. For types [A, B] two items are
						// added, A checked, the tooltip reads the add text plus "A", and the split
						// button is shown; with one type the plain button is shown, but its item
						// still exists for OnAdd to read.
						for (int i = 0; i < types.Length; i++)
							this.ManageButtonAddSplit(false, types[i], i == 0);
						this.contextMenuItemAdd.Text = this.buttonAdd.ToolTipText = this.buttonAddSplit.ToolTipText = Localization.GetText(Properties.Resources.ControlObjectPad_Add, "ObjectPadControl_Add") + " " + this.buttonAddSplit.DropDownItems[0].Text;
					}
					this.buttonAddSplit.Available = (types != null && types.Length > 1);
					this.buttonAdd.Available = !this.buttonAddSplit.Available;
					
					// Add handlers to new manager
					AddRemoveEventHandlers(false);
				}

				// Refresh from manager state
				if (!this.IsDisposed)
				{
					// Each handler is replayed once so the grid, counters, advanced filters,
					// focus, selection and bold rows match the new manager; with a null manager
					// the table handler unbinds the grid instead.
					ObjectPadManager_ObjectTableChanged(this.ObjectPadManager, EventArgs.Empty);
					ObjectPadManager_TotalObjectsNumberChanged(this.ObjectPadManager, EventArgs.Empty);
					ObjectPadManager_AdvancedFiltersChanged(this.ObjectPadManager, EventArgs.Empty);
					ObjectPadManager_AdvancedFilterPadManagerChanged(this.ObjectPadManager, EventArgs.Empty);
					ObjectPadManager_FocusedIdChanged(this.ObjectPadManager, EventArgs.Empty);
					ObjectPadManager_SelectedIdsChanged(this.ObjectPadManager, EventArgs.Empty);
					ObjectPadManager_BoldIdsChanged(this.ObjectPadManager, EventArgs.Empty);
					// Visibility follows the manager's Allow flags; a null manager hides every
					// optional part.
					this.buttonUpdateAdditionalFilters.Visible = this.ObjectPadManager != null && this.ObjectPadManager.AllowAdditionalFilters;
					this.contextMenuItemUpdateAdditionalFilters.Visible = this.ObjectPadManager != null && this.ObjectPadManager.AllowAdditionalFilters;
					panelAdvancedFilter.Visible = this.ObjectPadManager != null && this.ObjectPadManager.AllowAdvancedFilters;
					this.splitterAdvancedFilter.Visible = this.ObjectPadManager != null && this.ObjectPadManager.AllowAdvancedFilters;
					this.menuItemViewGridReportSheet.Visible = this.ObjectPadManager != null && this.ObjectPadManager.AllowReportSheet;
					this.menuItemViewGridAdvancedFilter.Visible = this.ObjectPadManager != null && this.ObjectPadManager.AllowAdvancedFilters;
					panelNavigation.Visible = this.ObjectPadManager != null && this.ObjectPadManager.AllowNavigation;
					// Passing Apply's current enabled state keeps it as it was while every other
					// action is re-evaluated against the new manager.
					UpdateObjectPadActions(this.buttonApplyFilter.Enabled);
					UpdateGridHeaderFooter();
					// Runs last because the column lookups in SetDefaultFilters need the columns
					// that the table handler has just created.
					SetDefaultFilters();
				}
			}
		}

		/// <summary>
		/// Only loads the manager's default filters into the controls; nothing is sent to the
		/// manager until OnApplyFilter runs, for example from the constructor when applyFilter is
		/// true.
		/// </summary>
		private void SetDefaultFilters()
		{
			if (this.ObjectPadManager != null)
			{
				// advanced filter
				if (this.ObjectPadManager.DefaultAdvancedFilter != null)
					this.oneToOneRelationFilter.SelectedObject = this.ObjectPadManager.DefaultAdvancedFilter;

				// additional filters
				if (this.ObjectPadManager.DefaultAdditionalFilters != null)
					this._lastAdditionalFilters = this.ObjectPadManager.DefaultAdditionalFilters;

				// filter expression on grid
				if (this.ObjectPadManager.DefaultColumnFilters != null)
				{
					// Both stores are cleared first: the view's filter-row table and
					// _filterValues, which OnApplyFilter reads before the typed text.
					this.gridView.ActiveFilter.Clear();
					this.gridView.ClearColumnsFilter();	
					this._filterValues.Clear();
					foreach (ColumnFilter columnFilter in this.ObjectPadManager.DefaultColumnFilters)
					{
						// A column name missing from the grid yields a null column, which
						// AddFilterRowValue ignores; the name is still stored in _filterValues,
						// but OnApplyFilter walks only real grid columns, so it is never sent.
						this.gridView.AddFilterRowValue(this.gridView.Columns[columnFilter.ColumnName], columnFilter.FilterObject);
						this._filterValues[columnFilter.ColumnName] = columnFilter.FilterObject;
					}
				}
			}
		}

		public bool SaveIsRequired
		{
			// True as soon as any open property sheet reports unsaved changes; false when none is
			// open.
			get
			{
				foreach (PropertySheetForm propertySheetForm in _openedPropertySheetForms)
					if (propertySheetForm.SaveIsRequired)
						return true;
				return false;
			}
		}

		private bool IsIdPropertyOK
		{
			// Guard used by row lookup, id reading, bold drawing and the browser: a manager, a
			// non-empty id property name, a table, and a table column with that name must all
			// exist.
			get { return this.ObjectPadManager != null && !string.IsNullOrEmpty(this.ObjectPadManager.ObjectIdProperty) &&
					this.ObjectPadManager.ObjectTable != null && this.ObjectPadManager.ObjectTable.Columns.Contains(this.ObjectPadManager.ObjectIdProperty); }
		}
		#endregion

		#region Events
		/// <summary>
		/// Raised just before a property sheet, report preview or filter popup is shown; FormOpened
		/// follows only for modeless property sheets.
		/// </summary>
		public event EventHandler<FormOpenEventArgs> FormOpening;
		protected virtual void OnRaiseFormOpening(FormOpenEventArgs e)
		{
			// Copying the delegate into a local first means a subscriber removing itself after the
			// null test cannot make the call hit null.
			EventHandler<FormOpenEventArgs> handler = FormOpening;
			if (handler != null)
				handler(this, e);
		}
		public event EventHandler<FormOpenEventArgs> FormOpened;
		protected virtual void OnRaiseFormOpened(FormOpenEventArgs e)
		{
			EventHandler<FormOpenEventArgs> handler = FormOpened;
			if (handler != null)
				handler(this, e);
		}
		/// <summary>
		/// Raised when a property sheet closes, when a tracked report preview is released, and
		/// after the additional-filters dialog.
		/// </summary>
		public event EventHandler<FormCloseEventArgs> FormClosed;
		protected virtual void OnRaiseFormClosed(FormCloseEventArgs e)
		{
			EventHandler<FormCloseEventArgs> handler = FormClosed;
			if (handler != null)
				handler(this, e);
		}
		#endregion

		#region Events overridding

		protected override void OnLoad(EventArgs args)
		{
			base.OnLoad(args);
			// Runs after the base load, so texts set earlier, such as the add tooltips set by the
			// manager setter in the constructor, are the values handed to Localization.GetText.
			Localize();
		}

		private void Localize()
		{
			this.buttonAdd.Text = Localization.GetText(this.buttonAdd.Text, "ObjectPadControl_ButtonAdd_Text");
			this.buttonAdd.ToolTipText = Localization.GetText(this.buttonAdd.ToolTipText, "ObjectPadControl_ButtonAdd_ToolTip");
			this.buttonAddSplit.Text = Localization.GetText(this.buttonAddSplit.Text, "ObjectPadControl_ButtonAddSplit_Text");
			this.buttonAddSplit.ToolTipText = Localization.GetText(this.buttonAddSplit.ToolTipText, "ObjectPadControl_ButtonAddSplit_ToolTip");
			this.buttonApplyFilter.ToolTipText = Localization.GetText(this.buttonApplyFilter.ToolTipText, "ObjectPadControl_ButtonApplyFilter_ToolTip");
			this.buttonDelete.Text = Localization.GetText(this.buttonDelete.Text, "ObjectPadControl_ButtonDelete_Text");
			this.buttonDelete.ToolTipText = Localization.GetText(this.buttonDelete.ToolTipText, "ObjectPadControl_ButtonDelete_ToolTip");
			this.buttonDuplicate.Text = Localization.GetText(this.buttonDuplicate.Text, "ObjectPadControl_ButtonDuplicate_Text");
			this.buttonDuplicate.ToolTipText = Localization.GetText(this.buttonDuplicate.ToolTipText, "ObjectPadControl_ButtonDuplicate_ToolTip");
			this.buttonOpen.Text = Localization.GetText(this.buttonOpen.Text, "ObjectPadControl_ButtonOpen_Text");
			this.buttonOpen.ToolTipText = Localization.GetText(this.buttonOpen.ToolTipText, "ObjectPadControl_ButtonOpen_ToolTip");
			this.buttonPreview.ToolTipText = Localization.GetText(this.buttonPreview.ToolTipText, "ObjectPadControl_ButtonPreview_ToolTip");
			this.buttonPrint.ToolTipText = Localization.GetText(this.buttonPrint.ToolTipText, "ObjectPadControl_ButtonPrint_ToolTip");
			this.buttonResetFilter.ToolTipText = Localization.GetText(this.buttonResetFilter.ToolTipText, "ObjectPadControl_ButtonResetFilter_ToolTip");
			this.buttonUpdateAdditionalFilters.ToolTipText = Localization.GetText(this.buttonUpdateAdditionalFilters.ToolTipText, "ObjectPadControl_ButtonUpdateAdditionalFilters_ToolTip");
			this.buttonView.ToolTipText = Localization.GetText(this.buttonView.ToolTipText, "ObjectPadControl_ButtonView_ToolTip");
			this.contextMenuItemAdd.Text = Localization.GetText(this.contextMenuItemAdd.Text, "ObjectPadControl_ContextMenuItemAdd_Text");
			this.contextMenuItemApplyFilter.Text = Localization.GetText(this.contextMenuItemApplyFilter.Text, "ObjectPadControl_ContextMenuItemApplyFilter_Text");
			this.contextMenuItemDelete.Text = Localization.GetText(this.contextMenuItemDelete.Text, "ObjectPadControl_ContextMenuItemDelete_Text");
			this.contextMenuItemDuplicate.Text = Localization.GetText(this.contextMenuItemDuplicate.Text, "ObjectPadControl_ContextMenuItemDuplicate_Text");
			this.contextMenuItemOpen.Text = Localization.GetText(this.contextMenuItemOpen.Text, "ObjectPadControl_ContextMenuItemOpen_Text");
			this.contextMenuItemPrintGrid.Text = Localization.GetText(this.contextMenuItemPrintGrid.Text, "ObjectPadControl_ContextMenuItemPrintGrid_Text");
			this.contextMenuItemResetFilter.Text = Localization.GetText(this.contextMenuItemResetFilter.Text, "ObjectPadControl_ContextMenuItemResetFilter_Text");
			this.contextMenuItemUpdateAdditionalFilters.Text = Localization.GetText(this.contextMenuItemUpdateAdditionalFilters.Text, "ObjectPadControl_ContextMenuItemUpdateAdditionalFilters_Text");			
			this.labelAdvancedFilter.Text = Localization.GetText(this.labelAdvancedFilter.Text, "ObjectPadControl_LabelAdvancedFilter_Text");
			this.labelGridHeader.Text = Localization.GetText(this.labelGridHeader.Text, "ObjectPadControl_LabelGridHeader_Text");
			this.labelPages.Text = Localization.GetText(this.labelPages.Text, "ObjectPadControl_LabelPages_Text");
			this.menuItemPreviewGrid.Text = Localization.GetText(this.menuItemPreviewGrid.Text, "ObjectPadControl_MenuItemPreviewGrid_Text");
			this.menuItemPreviewReportSheet.Text = Localization.GetText(this.menuItemPreviewReportSheet.Text, "ObjectPadControl_MenuItemPreviewReportSheet_Text");
			this.menuItemPrintGrid.Text = Localization.GetText(this.menuItemPrintGrid.Text, "ObjectPadControl_MenuItemPrintGrid_Text");
			this.menuItemPrintReportSheet.Text = Localization.GetText(this.menuItemPrintReportSheet.Text, "ObjectPadControl_MenuItemPrintReportSheet_Text");
			this.menuItemViewGrid.Text = Localization.GetText(this.menuItemViewGrid.Text, "ObjectPadControl_MenuItemViewGrid_Text");
			this.menuItemViewGridAdvancedFilter.Text = Localization.GetText(this.menuItemViewGridAdvancedFilter.Text, "ObjectPadControl_MenuItemViewGridAdvancedFilter_Text");
			this.menuItemViewGridReportSheet.Text = Localization.GetText(this.menuItemViewGridReportSheet.Text, "ObjectPadControl_MenuItemViewGridReportSheet_Text");
		}
        #endregion

		#region Private Members

		private bool _navigateCompleted = true;
		private readonly ArrayList _boldIds = new ArrayList();
		private readonly Dictionary<string, object> _filterValues = new Dictionary<string, object>();
		private readonly List<PropertySheetForm> _openedPropertySheetForms = new List<PropertySheetForm>();
		private readonly List<ReportPreviewForm> _openedReportPreviewForms = new List<ReportPreviewForm>();
		private readonly List<GridColumn> _ascendingSortedColumns = new List<GridColumn>();
		private readonly List<GridColumn> _descendingSortedColumns = new List<GridColumn>();
        private DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit filterEditorEllipsisReadOnly;
        private DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit filterEditorEllipsis;
		private Dictionary<Guid, Cursor> _cursorsToRestore = new Dictionary<Guid, Cursor>();
		private Cursor _cursorToReset = Cursors.Default;

		#endregion

		#region Constructors, dispose, initialize...

		#region Constructor

		/// <summary>
		/// Minimal constructor (define more later).
		/// </summary>
		/// <param name="manager">Accessor for data.</param>
        /// <param name="applyFilter">If True, make an first filter on the table.</param>
		public ObjectPadControl(IObjectPadManager manager, bool applyFilter)
		{
			// The splitter positions are read straight after InitializeComponent, before the view
			// click below moves both splitters to MinSize, so they keep the designed sizes for
			// later views.
			InitializeComponent();
            this.panelAdvancedFilter.BackColor = Color.FromKnownColor(KnownColor.Control);
			_advancedFilterSplitterLastPosition = this.splitterAdvancedFilter.SplitPosition;
			_gridSplitterLastPosition = this.splitterGrid.SplitPosition;
			// Acts like a click on the grid-only view item: it checks it, sets the view tooltip
			// and collapses the report and advanced-filter panels.
			this.DropDownMenuViewClick (this.menuItemViewGrid, EventArgs.Empty);
			this.gridView.Appearance.EvenRow.BackColor = _cLightGrey;
			this.filterEditorStringReadOnly.Appearance.BackColor = _cLightGrey;
			// Assigned through the property so the manager's events are hooked and the grid is
			// filled before the optional first filter.
			ObjectPadManager = manager;
            if (ObjectPadManager != null && applyFilter)
			    OnApplyFilter();
		}
		
		/// <summary>
		/// Internal use minimal constructor.
		/// </summary>
		public ObjectPadControl() : this(null, false)
		{
		}
		#endregion

		#region Dispose
		/// <summary>
		/// Teardown order: manager and selector events are unhooked, the parent form gets its saved
		/// KeyPreview and AcceptButton back, the added report items go, property sheets close
		/// without saving and are disposed, previews are released, Add items and the popup handler
		/// are dropped, and the shared snapshot form is closed. That form is static, so disposing
		/// any instance removes it for all of them.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				AddRemoveEventHandlers(true);
				oneToOneRelationFilter.BrowseButtonClicked -= new EventHandler(oneToOneRelationFilter_BrowseButtonClicked);
				oneToOneRelationFilter.KeyDown -= new KeyEventHandler(ControlKeyDown);
				if (this._parentForm != null)
				{
					this._parentForm.KeyPreview = this._parentFormKeyPreview;
					this._parentForm.AcceptButton = this._parentFormAcceptButton;
					AddRemoveEventHandler_ParentForm(true);
					this._parentForm = null;
				}
				InitializeAdditionalReports(null);
				// Closing fires each sheet's Closed handler, which disposes it and removes it from
				// the list; the loop below catches any sheet still left. ToArray is needed because
				// the list shrinks while it is walked.
				ClosePropertySheets(SaveOption.WithoutSave);
				foreach (PropertySheetForm form in _openedPropertySheetForms.ToArray())
					ManagePropertySheetForm(true, form);
				foreach (ReportPreviewForm form in _openedReportPreviewForms.ToArray())
					ManageReportPreviewForm(true, form);
				this.ManageButtonAddSplit(true, null, false);
				this.ManageCurrentFilterDialog(null);
				ManageFormFocus(true, null, null);
				if (components != null) components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Designer layout. DevExpress sorting, grouping, column filtering and column menus are all
		/// off: the control keeps its own sort lists and sends filters to the manager. The six
		/// filter editors combine typing allowed or read-only with no button, a combo button or an
		/// ellipsis button, and the read-only combo and ellipsis ones add a Delete button handled
		/// in FilterEditor_ButtonClick.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ObjectPadControl));
            this.contextMenuItemSeperator1 = new System.Windows.Forms.MenuItem();
            this.contextMenuItemDuplicate = new System.Windows.Forms.MenuItem();
            this.contextMenuItemAdd = new System.Windows.Forms.MenuItem();
            this.contextMenuGrid = new System.Windows.Forms.ContextMenu();
            this.contextMenuItemOpen = new System.Windows.Forms.MenuItem();
            this.contextMenuItemDelete = new System.Windows.Forms.MenuItem();
            this.contextMenuItemUpdateAdditionalFilters = new System.Windows.Forms.MenuItem();
            this.contextMenuItemApplyFilter = new System.Windows.Forms.MenuItem();
            this.contextMenuItemResetFilter = new System.Windows.Forms.MenuItem();
            this.contextMenuItemSeparator2 = new System.Windows.Forms.MenuItem();
            this.contextMenuItemPrintGrid = new System.Windows.Forms.MenuItem();
            this.panelMain = new System.Windows.Forms.Panel();
            this.panelObjectPad = new System.Windows.Forms.Panel();
            this.panelGrid = new System.Windows.Forms.Panel();
            this.panelGridBorders = new System.Windows.Forms.Panel();
            this.grid = new TorvoZo.Windows.Forms.Grid();
            this.gridView = new TorvoZo.Windows.Forms.ObjectPadControl.MyGridView();
            this.filterEditorString = new DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit();
            this.filterEditorStringReadOnly = new DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit();
            this.filterEditorCombo = new DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit();
            this.filterEditorComboReadOnly = new DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit();
            this.filterEditorEllipsis = new DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit();
            this.filterEditorEllipsisReadOnly = new DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit();
            this.panelGridHeader = new System.Windows.Forms.Panel();
            this.labelGridHeader = new System.Windows.Forms.Label();
            this.panelNavigation = new System.Windows.Forms.Panel();
            this.buttonFirst = new System.Windows.Forms.Button();
            this.buttonPrevious = new System.Windows.Forms.Button();
            this.buttonLast = new System.Windows.Forms.Button();
            this.buttonNext = new System.Windows.Forms.Button();
            this.labelPages = new System.Windows.Forms.Label();
            this.splitterGrid = new TorvoZo.Windows.Forms.Splitter();
            this.panelBrowser = new System.Windows.Forms.Panel();
            this.panelBrowserBorders = new System.Windows.Forms.Panel();
            this.reportViewer = new TorvoZo.Windows.Forms.ReportViewerControl();
            this.splitterAdvancedFilter = new TorvoZo.Windows.Forms.Splitter();
            this.panelAdvancedFilter = new System.Windows.Forms.Panel();
            this.groupBoxFilter = new System.Windows.Forms.GroupBox();
            this.oneToOneRelationFilter = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.labelAdvancedFilter = new System.Windows.Forms.Label();
            this.imageListSortOrder = new System.Windows.Forms.ImageList(this.components);
            this.toolStrip = new System.Windows.Forms.ToolStrip();
            this.buttonView = new System.Windows.Forms.ToolStripSplitButton();
            this.menuItemViewGrid = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemViewGridReportSheet = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemViewGridAdvancedFilter = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.buttonOpen = new System.Windows.Forms.ToolStripButton();
            this.buttonAdd = new System.Windows.Forms.ToolStripButton();
            this.buttonAddSplit = new System.Windows.Forms.ToolStripSplitButton();
            this.buttonDuplicate = new System.Windows.Forms.ToolStripButton();
            this.buttonDelete = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.buttonUpdateAdditionalFilters = new System.Windows.Forms.ToolStripButton();
            this.buttonApplyFilter = new System.Windows.Forms.ToolStripButton();
            this.buttonResetFilter = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.buttonPreview = new System.Windows.Forms.ToolStripSplitButton();
            this.menuItemPreviewGrid = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemPreviewReportSheet = new System.Windows.Forms.ToolStripMenuItem();
            this.buttonPrint = new System.Windows.Forms.ToolStripSplitButton();
            this.menuItemPrintGrid = new System.Windows.Forms.ToolStripMenuItem();
            this.menuItemPrintReportSheet = new System.Windows.Forms.ToolStripMenuItem();
            this.panelMain.SuspendLayout();
            this.panelObjectPad.SuspendLayout();
            this.panelGrid.SuspendLayout();
            this.panelGridBorders.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.filterEditorString)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.filterEditorStringReadOnly)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.filterEditorCombo)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.filterEditorComboReadOnly)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.filterEditorEllipsis)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.filterEditorEllipsisReadOnly)).BeginInit();
            this.panelGridHeader.SuspendLayout();
            this.panelNavigation.SuspendLayout();
            this.panelBrowser.SuspendLayout();
            this.panelBrowserBorders.SuspendLayout();
            this.panelAdvancedFilter.SuspendLayout();
            this.groupBoxFilter.SuspendLayout();
            this.toolStrip.SuspendLayout();
            this.SuspendLayout();
            // 
            // contextMenuItemSeperator1
            // 
            this.contextMenuItemSeperator1.Index = 4;
            resources.ApplyResources(this.contextMenuItemSeperator1, "contextMenuItemSeperator1");
            // 
            // contextMenuItemDuplicate
            // 
            this.contextMenuItemDuplicate.Index = 2;
            resources.ApplyResources(this.contextMenuItemDuplicate, "contextMenuItemDuplicate");
            this.contextMenuItemDuplicate.Click += new System.EventHandler(this.contextMenuItemDuplicate_Click);
            // 
            // contextMenuItemAdd
            // 
            this.contextMenuItemAdd.Index = 1;
            resources.ApplyResources(this.contextMenuItemAdd, "contextMenuItemAdd");
            this.contextMenuItemAdd.Click += new System.EventHandler(this.contextMenuItemAdd_Click);
            // 
            // contextMenuGrid
            // 
            this.contextMenuGrid.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.contextMenuItemOpen,
            this.contextMenuItemAdd,
            this.contextMenuItemDuplicate,
            this.contextMenuItemDelete,
            this.contextMenuItemSeperator1,
            this.contextMenuItemUpdateAdditionalFilters,
            this.contextMenuItemApplyFilter,
            this.contextMenuItemResetFilter,
            this.contextMenuItemSeparator2,
            this.contextMenuItemPrintGrid});
            // 
            // contextMenuItemOpen
            // 
            this.contextMenuItemOpen.Index = 0;
            resources.ApplyResources(this.contextMenuItemOpen, "contextMenuItemOpen");
            this.contextMenuItemOpen.Click += new System.EventHandler(this.contextMenuItemOpen_Click);
            // 
            // contextMenuItemDelete
            // 
            this.contextMenuItemDelete.Index = 3;
            resources.ApplyResources(this.contextMenuItemDelete, "contextMenuItemDelete");
            this.contextMenuItemDelete.Click += new System.EventHandler(this.contextMenuItemDelete_Click);
            // 
            // contextMenuItemUpdateAdditionalFilters
            // 
            this.contextMenuItemUpdateAdditionalFilters.Index = 5;
            resources.ApplyResources(this.contextMenuItemUpdateAdditionalFilters, "contextMenuItemUpdateAdditionalFilters");
            this.contextMenuItemUpdateAdditionalFilters.Click += new System.EventHandler(this.contextMenuItemCreateFilter_Click);
            // 
            // contextMenuItemApplyFilter
            // 
            this.contextMenuItemApplyFilter.Index = 6;
            resources.ApplyResources(this.contextMenuItemApplyFilter, "contextMenuItemApplyFilter");
            this.contextMenuItemApplyFilter.Click += new System.EventHandler(this.contextMenuItemApplyFilter_Click);
            // 
            // contextMenuItemResetFilter
            // 
            this.contextMenuItemResetFilter.Index = 7;
            resources.ApplyResources(this.contextMenuItemResetFilter, "contextMenuItemResetFilter");
            this.contextMenuItemResetFilter.Click += new System.EventHandler(this.contextMenuItemResetFilter_Click);
            // 
            // contextMenuItemSeparator2
            // 
            this.contextMenuItemSeparator2.Index = 8;
            resources.ApplyResources(this.contextMenuItemSeparator2, "contextMenuItemSeparator2");
            // 
            // contextMenuItemPrintGrid
            // 
            this.contextMenuItemPrintGrid.Index = 9;
            resources.ApplyResources(this.contextMenuItemPrintGrid, "contextMenuItemPrintGrid");
            this.contextMenuItemPrintGrid.Click += new System.EventHandler(this.contextMenuItemPrintGrid_Click);
            // 
            // panelMain
            // 
            this.panelMain.Controls.Add(this.panelObjectPad);
            this.panelMain.Controls.Add(this.splitterGrid);
            this.panelMain.Controls.Add(this.panelBrowser);
            this.panelMain.Controls.Add(this.splitterAdvancedFilter);
            this.panelMain.Controls.Add(this.panelAdvancedFilter);
            resources.ApplyResources(this.panelMain, "panelMain");
            this.panelMain.Name = "panelMain";
            // 
            // panelObjectPad
            // 
            this.panelObjectPad.BackColor = System.Drawing.Color.White;
            this.panelObjectPad.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelObjectPad.Controls.Add(this.panelGrid);
            this.panelObjectPad.Controls.Add(this.panelGridHeader);
            this.panelObjectPad.Controls.Add(this.panelNavigation);
            resources.ApplyResources(this.panelObjectPad, "panelObjectPad");
            this.panelObjectPad.Name = "panelObjectPad";
            // 
            // panelGrid
            // 
            this.panelGrid.Controls.Add(this.panelGridBorders);
            resources.ApplyResources(this.panelGrid, "panelGrid");
            this.panelGrid.Name = "panelGrid";
            // 
            // panelGridBorders
            // 
            resources.ApplyResources(this.panelGridBorders, "panelGridBorders");
            this.panelGridBorders.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelGridBorders.Controls.Add(this.grid);
            this.panelGridBorders.Name = "panelGridBorders";
            // 
            // grid
            // 
            this.grid.DefaultImageAlignment = TorvoZo.Windows.Forms.Grid.ImageAlignment.Left;
            resources.ApplyResources(this.grid, "grid");
            // 
            // 
            // 
            this.grid.EmbeddedNavigator.Name = "";
            this.grid.MainView = this.gridView;
            this.grid.Name = "grid";
            this.grid.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.filterEditorString,
            this.filterEditorStringReadOnly,
            this.filterEditorCombo,
            this.filterEditorComboReadOnly,
            this.filterEditorEllipsis,
            this.filterEditorEllipsisReadOnly});
            this.grid.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView});
            this.grid.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ControlKeyDown);
            // 
            // gridView
            // 
            this.gridView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus;
            this.gridView.GridControl = this.grid;
            this.gridView.Name = "gridView";
            this.gridView.OptionsBehavior.Editable = false;
            this.gridView.OptionsCustomization.AllowFilter = false;
            this.gridView.OptionsCustomization.AllowGroup = false;
            this.gridView.OptionsCustomization.AllowSort = false;
            this.gridView.OptionsFilter.AllowColumnMRUFilterList = false;
            this.gridView.OptionsFilter.AllowMRUFilterList = false;
            this.gridView.OptionsLayout.Columns.AddNewColumns = false;
            this.gridView.OptionsLayout.Columns.RemoveOldColumns = false;
            this.gridView.OptionsMenu.EnableColumnMenu = false;
            this.gridView.OptionsMenu.EnableFooterMenu = false;
            this.gridView.OptionsMenu.EnableGroupPanelMenu = false;
            this.gridView.OptionsSelection.EnableAppearanceFocusedCell = false;
            this.gridView.OptionsSelection.EnableAppearanceHideSelection = false;
            this.gridView.OptionsSelection.MultiSelect = true;
            this.gridView.OptionsSelection.UseIndicatorForSelection = false;
            this.gridView.OptionsView.EnableAppearanceEvenRow = true;
            this.gridView.OptionsView.ShowAutoFilterRow = true;
            this.gridView.OptionsView.ShowDetailButtons = false;
            this.gridView.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never;
            this.gridView.OptionsView.ShowGroupPanel = false;
            this.gridView.OptionsView.ShowIndicator = false;
            this.gridView.PaintStyleName = "WindowsXP";
            this.gridView.ShowButtonMode = DevExpress.XtraGrid.Views.Base.ShowButtonModeEnum.ShowAlways;
            this.gridView.DragObjectDrop += new DevExpress.XtraGrid.Views.Base.DragObjectDropEventHandler(this.gridView_DragObjectDrop);
            this.gridView.CustomDrawColumnHeader += new DevExpress.XtraGrid.Views.Grid.ColumnHeaderCustomDrawEventHandler(this.gridView_CustomDrawColumnHeader);
            this.gridView.CustomDrawCell += new DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventHandler(this.gridView_CustomDrawCell);
            this.gridView.ShowGridMenu += new DevExpress.XtraGrid.Views.Grid.GridMenuEventHandler(this.gridView_ShowGridMenu);
            this.gridView.SelectionChanged += new DevExpress.Data.SelectionChangedEventHandler(this.gridView_SelectionChanged);
            this.gridView.FocusedRowChanged += new DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventHandler(this.gridView_FocusedRowChanged);
            this.gridView.Click += new System.EventHandler(this.gridView_Click);
            this.gridView.DoubleClick += new System.EventHandler(this.gridView_DoubleClick);
            this.gridView.DataSourceChanged += new System.EventHandler(this.gridView_DataSourceChanged);
            this.gridView.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ControlKeyDown);
            // 
            // filterEditorString
            // 
            resources.ApplyResources(this.filterEditorString, "filterEditorString");
            this.filterEditorString.Name = "filterEditorString";
            this.filterEditorString.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard;
            this.filterEditorString.EditValueChanging += new DevExpress.XtraEditors.Controls.ChangingEventHandler(this.FilterEditor_EditValueChanging);
            this.filterEditorString.Enter += new System.EventHandler(this.FilterEditor_Enter);
            this.filterEditorString.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ControlKeyDown);
            // 
            // filterEditorStringReadOnly
            // 
            resources.ApplyResources(this.filterEditorStringReadOnly, "filterEditorStringReadOnly");
            this.filterEditorStringReadOnly.Name = "filterEditorStringReadOnly";
            this.filterEditorStringReadOnly.Enter += new System.EventHandler(this.FilterEditor_Enter);
            this.filterEditorStringReadOnly.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ControlKeyDown);
            // 
            // filterEditorCombo
            // 
            resources.ApplyResources(this.filterEditorCombo, "filterEditorCombo");
            this.filterEditorCombo.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.filterEditorCombo.Name = "filterEditorCombo";
            this.filterEditorCombo.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard;
            this.filterEditorCombo.QueryPopUp += new System.ComponentModel.CancelEventHandler(this.FilterEditor_QueryPopup);
            this.filterEditorCombo.EditValueChanging += new DevExpress.XtraEditors.Controls.ChangingEventHandler(this.FilterEditor_EditValueChanging);
            this.filterEditorCombo.Enter += new System.EventHandler(this.FilterEditor_Enter);
            this.filterEditorCombo.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ControlKeyDown);
            // 
            // filterEditorComboReadOnly
            // 
            resources.ApplyResources(this.filterEditorComboReadOnly, "filterEditorComboReadOnly");
            this.filterEditorComboReadOnly.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo),
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Delete)});
            this.filterEditorComboReadOnly.Name = "filterEditorComboReadOnly";
            this.filterEditorComboReadOnly.QueryPopUp += new System.ComponentModel.CancelEventHandler(this.FilterEditor_QueryPopup);
            this.filterEditorComboReadOnly.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.FilterEditor_ButtonClick);
            this.filterEditorComboReadOnly.Enter += new System.EventHandler(this.FilterEditor_Enter);
            this.filterEditorComboReadOnly.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ControlKeyDown);
            // 
            // filterEditorEllipsis
            // 
            resources.ApplyResources(this.filterEditorEllipsis, "filterEditorEllipsis");
            this.filterEditorEllipsis.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.filterEditorEllipsis.Name = "filterEditorEllipsis";
            this.filterEditorEllipsis.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard;
            this.filterEditorEllipsis.QueryPopUp += new System.ComponentModel.CancelEventHandler(this.FilterEditor_QueryPopup);
            this.filterEditorEllipsis.EditValueChanging += new DevExpress.XtraEditors.Controls.ChangingEventHandler(this.FilterEditor_EditValueChanging);
            this.filterEditorEllipsis.Enter += new System.EventHandler(this.FilterEditor_Enter);
            this.filterEditorEllipsis.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ControlKeyDown);
            // 
            // filterEditorEllipsisReadOnly
            // 
            resources.ApplyResources(this.filterEditorEllipsisReadOnly, "filterEditorEllipsisReadOnly");
            this.filterEditorEllipsisReadOnly.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(),
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Delete)});
            this.filterEditorEllipsisReadOnly.Name = "filterEditorEllipsisReadOnly";
            this.filterEditorEllipsisReadOnly.QueryPopUp += new System.ComponentModel.CancelEventHandler(this.FilterEditor_QueryPopup);
            this.filterEditorEllipsisReadOnly.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.FilterEditor_ButtonClick);
            this.filterEditorEllipsisReadOnly.Enter += new System.EventHandler(this.FilterEditor_Enter);
            this.filterEditorEllipsisReadOnly.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ControlKeyDown);
            // 
            // panelGridHeader
            // 
            this.panelGridHeader.BackColor = System.Drawing.Color.White;
            this.panelGridHeader.Controls.Add(this.labelGridHeader);
            resources.ApplyResources(this.panelGridHeader, "panelGridHeader");
            this.panelGridHeader.Name = "panelGridHeader";
            // 
            // labelGridHeader
            // 
            resources.ApplyResources(this.labelGridHeader, "labelGridHeader");
            this.labelGridHeader.Name = "labelGridHeader";
            // 
            // panelNavigation
            // 
            this.panelNavigation.Controls.Add(this.buttonFirst);
            this.panelNavigation.Controls.Add(this.buttonPrevious);
            this.panelNavigation.Controls.Add(this.buttonLast);
            this.panelNavigation.Controls.Add(this.buttonNext);
            this.panelNavigation.Controls.Add(this.labelPages);
            resources.ApplyResources(this.panelNavigation, "panelNavigation");
            this.panelNavigation.Name = "panelNavigation";
            // 
            // buttonFirst
            // 
            resources.ApplyResources(this.buttonFirst, "buttonFirst");
            this.buttonFirst.Name = "buttonFirst";
            this.buttonFirst.UseVisualStyleBackColor = false;
            this.buttonFirst.Click += new System.EventHandler(this.buttonFirst_Click);
            // 
            // buttonPrevious
            // 
            resources.ApplyResources(this.buttonPrevious, "buttonPrevious");
            this.buttonPrevious.Name = "buttonPrevious";
            this.buttonPrevious.UseVisualStyleBackColor = false;
            this.buttonPrevious.Click += new System.EventHandler(this.buttonPrevious_Click);
            // 
            // buttonLast
            // 
            resources.ApplyResources(this.buttonLast, "buttonLast");
            this.buttonLast.Name = "buttonLast";
            this.buttonLast.UseVisualStyleBackColor = false;
            this.buttonLast.Click += new System.EventHandler(this.buttonLast_Click);
            // 
            // buttonNext
            // 
            resources.ApplyResources(this.buttonNext, "buttonNext");
            this.buttonNext.Name = "buttonNext";
            this.buttonNext.UseVisualStyleBackColor = false;
            this.buttonNext.Click += new System.EventHandler(this.buttonNext_Click);
            // 
            // labelPages
            // 
            resources.ApplyResources(this.labelPages, "labelPages");
            this.labelPages.Name = "labelPages";
            this.labelPages.Resize += new System.EventHandler(this.labelPages_Resize);
            // 
            // splitterGrid
            // 
            resources.ApplyResources(this.splitterGrid, "splitterGrid");
            this.splitterGrid.ImageHorizontalDown = ((System.Drawing.Image)(resources.GetObject("splitterGrid.ImageHorizontalDown")));
            this.splitterGrid.ImageHorizontalUp = ((System.Drawing.Image)(resources.GetObject("splitterGrid.ImageHorizontalUp")));
            this.splitterGrid.ImageVerticalLeft = ((System.Drawing.Image)(resources.GetObject("splitterGrid.ImageVerticalLeft")));
            this.splitterGrid.ImageVerticalRight = ((System.Drawing.Image)(resources.GetObject("splitterGrid.ImageVerticalRight")));
            this.splitterGrid.Name = "splitterGrid";
            this.splitterGrid.ShadowColor = System.Drawing.Color.FromArgb(((int)(((byte)(31)))), ((int)(((byte)(60)))), ((int)(((byte)(97)))));
            this.splitterGrid.TabStop = false;
            this.splitterGrid.SplitterMoved += new System.Windows.Forms.SplitterEventHandler(this.splitterGrid_SplitterMoved);
            // 
            // panelBrowser
            // 
            this.panelBrowser.Controls.Add(this.panelBrowserBorders);
            resources.ApplyResources(this.panelBrowser, "panelBrowser");
            this.panelBrowser.Name = "panelBrowser";
            // 
            // panelBrowserBorders
            // 
            resources.ApplyResources(this.panelBrowserBorders, "panelBrowserBorders");
            this.panelBrowserBorders.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelBrowserBorders.Controls.Add(this.reportViewer);
            this.panelBrowserBorders.Name = "panelBrowserBorders";
            // 
            // reportViewer
            // 
            this.reportViewer.ActionButtonsLocation = TorvoZo.Windows.Forms.ReportViewerControl.ActionButtonsLocationEnum.None;
            resources.ApplyResources(this.reportViewer, "reportViewer");
            this.reportViewer.Name = "reportViewer";
            this.reportViewer.ReportDocument = null;
            // 
            // splitterAdvancedFilter
            // 
            resources.ApplyResources(this.splitterAdvancedFilter, "splitterAdvancedFilter");
            this.splitterAdvancedFilter.ImageHorizontalDown = ((System.Drawing.Image)(resources.GetObject("splitterAdvancedFilter.ImageHorizontalDown")));
            this.splitterAdvancedFilter.ImageHorizontalUp = ((System.Drawing.Image)(resources.GetObject("splitterAdvancedFilter.ImageHorizontalUp")));
            this.splitterAdvancedFilter.ImageVerticalLeft = ((System.Drawing.Image)(resources.GetObject("splitterAdvancedFilter.ImageVerticalLeft")));
            this.splitterAdvancedFilter.ImageVerticalRight = ((System.Drawing.Image)(resources.GetObject("splitterAdvancedFilter.ImageVerticalRight")));
            this.splitterAdvancedFilter.Name = "splitterAdvancedFilter";
            this.splitterAdvancedFilter.ShadowColor = System.Drawing.Color.FromArgb(((int)(((byte)(31)))), ((int)(((byte)(60)))), ((int)(((byte)(97)))));
            this.splitterAdvancedFilter.TabStop = false;
            this.splitterAdvancedFilter.SplitterMoved += new System.Windows.Forms.SplitterEventHandler(this.splitterAdvancedFilter_SplitterMoved);
            // 
            // panelAdvancedFilter
            // 
            this.panelAdvancedFilter.Controls.Add(this.groupBoxFilter);
            resources.ApplyResources(this.panelAdvancedFilter, "panelAdvancedFilter");
            this.panelAdvancedFilter.Name = "panelAdvancedFilter";
            // 
            // groupBoxFilter
            // 
            resources.ApplyResources(this.groupBoxFilter, "groupBoxFilter");
            this.groupBoxFilter.Controls.Add(this.oneToOneRelationFilter);
            this.groupBoxFilter.Controls.Add(this.labelAdvancedFilter);
            this.groupBoxFilter.Name = "groupBoxFilter";
            this.groupBoxFilter.TabStop = false;
            // 
            // oneToOneRelationFilter
            // 
            resources.ApplyResources(this.oneToOneRelationFilter, "oneToOneRelationFilter");
            this.oneToOneRelationFilter.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationFilter.ButtonBrowseImage")));
            this.oneToOneRelationFilter.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationFilter.ButtonEditImage")));
            this.oneToOneRelationFilter.ButtonEditVisible = false;
            this.oneToOneRelationFilter.Name = "oneToOneRelationFilter";
            this.oneToOneRelationFilter.SelectedObject = null;
            this.oneToOneRelationFilter.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationFilter_SelectedObjectChanged);
            this.oneToOneRelationFilter.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ControlKeyDown);
            // 
            // labelAdvancedFilter
            // 
            resources.ApplyResources(this.labelAdvancedFilter, "labelAdvancedFilter");
            this.labelAdvancedFilter.Name = "labelAdvancedFilter";
            // 
            // imageListSortOrder
            // 
            this.imageListSortOrder.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListSortOrder.ImageStream")));
            this.imageListSortOrder.TransparentColor = System.Drawing.Color.Transparent;
            this.imageListSortOrder.Images.SetKeyName(0, "navigate_open.png");
            this.imageListSortOrder.Images.SetKeyName(1, "navigate_close.png");
            // 
            // toolStrip
            // 
            this.toolStrip.CanOverflow = false;
            this.toolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.buttonView,
            this.toolStripSeparator1,
            this.buttonOpen,
            this.buttonAdd,
            this.buttonAddSplit,
            this.buttonDuplicate,
            this.buttonDelete,
            this.toolStripSeparator2,
            this.buttonUpdateAdditionalFilters,
            this.buttonApplyFilter,
            this.buttonResetFilter,
            this.toolStripSeparator3,
            this.buttonPreview,
            this.buttonPrint});
            resources.ApplyResources(this.toolStrip, "toolStrip");
            this.toolStrip.Name = "toolStrip";
            this.toolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            this.toolStrip.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ControlKeyDown);
            // 
            // buttonView
            // 
            this.buttonView.AutoToolTip = false;
            this.buttonView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.buttonView.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.menuItemViewGrid,
            this.menuItemViewGridReportSheet,
            this.menuItemViewGridAdvancedFilter});
            resources.ApplyResources(this.buttonView, "buttonView");
            this.buttonView.Margin = new System.Windows.Forms.Padding(4);
            this.buttonView.Name = "buttonView";
            this.buttonView.ButtonClick += new System.EventHandler(this.ViewButtonClick);
            // 
            // menuItemViewGrid
            // 
            this.menuItemViewGrid.Checked = true;
            this.menuItemViewGrid.CheckState = System.Windows.Forms.CheckState.Checked;
            this.menuItemViewGrid.Name = "menuItemViewGrid";
            resources.ApplyResources(this.menuItemViewGrid, "menuItemViewGrid");
            this.menuItemViewGrid.Click += new System.EventHandler(this.DropDownMenuViewClick);
            // 
            // menuItemViewGridReportSheet
            // 
            this.menuItemViewGridReportSheet.Name = "menuItemViewGridReportSheet";
            resources.ApplyResources(this.menuItemViewGridReportSheet, "menuItemViewGridReportSheet");
            this.menuItemViewGridReportSheet.Click += new System.EventHandler(this.DropDownMenuViewClick);
            // 
            // menuItemViewGridAdvancedFilter
            // 
            this.menuItemViewGridAdvancedFilter.Name = "menuItemViewGridAdvancedFilter";
            resources.ApplyResources(this.menuItemViewGridAdvancedFilter, "menuItemViewGridAdvancedFilter");
            this.menuItemViewGridAdvancedFilter.Click += new System.EventHandler(this.DropDownMenuViewClick);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Margin = new System.Windows.Forms.Padding(4);
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // buttonOpen
            // 
            this.buttonOpen.AutoToolTip = false;
            resources.ApplyResources(this.buttonOpen, "buttonOpen");
            this.buttonOpen.Margin = new System.Windows.Forms.Padding(4);
            this.buttonOpen.Name = "buttonOpen";
            this.buttonOpen.Click += new System.EventHandler(this.OpenClick);
            // 
            // buttonAdd
            // 
            this.buttonAdd.AutoToolTip = false;
            resources.ApplyResources(this.buttonAdd, "buttonAdd");
            this.buttonAdd.Margin = new System.Windows.Forms.Padding(4);
            this.buttonAdd.Name = "buttonAdd";
            this.buttonAdd.Click += new System.EventHandler(this.AddClick);
            // 
            // buttonAddSplit
            // 
            this.buttonAddSplit.AutoToolTip = false;
            resources.ApplyResources(this.buttonAddSplit, "buttonAddSplit");
            this.buttonAddSplit.Margin = new System.Windows.Forms.Padding(4);
            this.buttonAddSplit.Name = "buttonAddSplit";
            this.buttonAddSplit.ButtonClick += new System.EventHandler(this.AddClick);
            // 
            // buttonDuplicate
            // 
            this.buttonDuplicate.AutoToolTip = false;
            resources.ApplyResources(this.buttonDuplicate, "buttonDuplicate");
            this.buttonDuplicate.Margin = new System.Windows.Forms.Padding(4);
            this.buttonDuplicate.Name = "buttonDuplicate";
            this.buttonDuplicate.Click += new System.EventHandler(this.DuplicateClick);
            // 
            // buttonDelete
            // 
            this.buttonDelete.AutoToolTip = false;
            resources.ApplyResources(this.buttonDelete, "buttonDelete");
            this.buttonDelete.Margin = new System.Windows.Forms.Padding(4);
            this.buttonDelete.Name = "buttonDelete";
            this.buttonDelete.Click += new System.EventHandler(this.DeleteClick);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Margin = new System.Windows.Forms.Padding(4);
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
            // 
            // buttonUpdateAdditionalFilters
            // 
            this.buttonUpdateAdditionalFilters.AutoToolTip = false;
            this.buttonUpdateAdditionalFilters.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.buttonUpdateAdditionalFilters, "buttonUpdateAdditionalFilters");
            this.buttonUpdateAdditionalFilters.Margin = new System.Windows.Forms.Padding(4);
            this.buttonUpdateAdditionalFilters.Name = "buttonUpdateAdditionalFilters";
            this.buttonUpdateAdditionalFilters.Click += new System.EventHandler(this.CreateFilterClick);
            // 
            // buttonApplyFilter
            // 
            this.buttonApplyFilter.AutoToolTip = false;
            this.buttonApplyFilter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.buttonApplyFilter, "buttonApplyFilter");
            this.buttonApplyFilter.Name = "buttonApplyFilter";
            this.buttonApplyFilter.Click += new System.EventHandler(this.ApplyFilterClick);
            // 
            // buttonResetFilter
            // 
            this.buttonResetFilter.AutoToolTip = false;
            this.buttonResetFilter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.buttonResetFilter, "buttonResetFilter");
            this.buttonResetFilter.Margin = new System.Windows.Forms.Padding(4);
            this.buttonResetFilter.Name = "buttonResetFilter";
            this.buttonResetFilter.Click += new System.EventHandler(this.ResetFilterClick);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Margin = new System.Windows.Forms.Padding(4);
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            resources.ApplyResources(this.toolStripSeparator3, "toolStripSeparator3");
            // 
            // buttonPreview
            // 
            this.buttonPreview.AutoToolTip = false;
            this.buttonPreview.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.buttonPreview.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.menuItemPreviewGrid,
            this.menuItemPreviewReportSheet});
            resources.ApplyResources(this.buttonPreview, "buttonPreview");
            this.buttonPreview.Margin = new System.Windows.Forms.Padding(4);
            this.buttonPreview.Name = "buttonPreview";
            this.buttonPreview.ButtonClick += new System.EventHandler(this.PreviewPrintButtonClick);
            // 
            // menuItemPreviewGrid
            // 
            this.menuItemPreviewGrid.Checked = true;
            this.menuItemPreviewGrid.CheckState = System.Windows.Forms.CheckState.Checked;
            this.menuItemPreviewGrid.Name = "menuItemPreviewGrid";
            resources.ApplyResources(this.menuItemPreviewGrid, "menuItemPreviewGrid");
            this.menuItemPreviewGrid.Click += new System.EventHandler(this.DropDownMenuPrintClick);
            // 
            // menuItemPreviewReportSheet
            // 
            this.menuItemPreviewReportSheet.Name = "menuItemPreviewReportSheet";
            resources.ApplyResources(this.menuItemPreviewReportSheet, "menuItemPreviewReportSheet");
            this.menuItemPreviewReportSheet.Click += new System.EventHandler(this.DropDownMenuPrintClick);
            // 
            // buttonPrint
            // 
            this.buttonPrint.AutoToolTip = false;
            this.buttonPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.buttonPrint.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.menuItemPrintGrid,
            this.menuItemPrintReportSheet});
            resources.ApplyResources(this.buttonPrint, "buttonPrint");
            this.buttonPrint.Margin = new System.Windows.Forms.Padding(4);
            this.buttonPrint.Name = "buttonPrint";
            this.buttonPrint.ButtonClick += new System.EventHandler(this.PreviewPrintButtonClick);
            // 
            // menuItemPrintGrid
            // 
            this.menuItemPrintGrid.Checked = true;
            this.menuItemPrintGrid.CheckState = System.Windows.Forms.CheckState.Checked;
            this.menuItemPrintGrid.Name = "menuItemPrintGrid";
            resources.ApplyResources(this.menuItemPrintGrid, "menuItemPrintGrid");
            this.menuItemPrintGrid.Click += new System.EventHandler(this.DropDownMenuPrintClick);
            // 
            // menuItemPrintReportSheet
            // 
            this.menuItemPrintReportSheet.Name = "menuItemPrintReportSheet";
            resources.ApplyResources(this.menuItemPrintReportSheet, "menuItemPrintReportSheet");
            this.menuItemPrintReportSheet.Click += new System.EventHandler(this.DropDownMenuPrintClick);
            // 
            // ObjectPadControl
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.panelMain);
            this.Controls.Add(this.toolStrip);
            resources.ApplyResources(this, "$this");
            this.Name = "ObjectPadControl";
            this.Load += new System.EventHandler(this.ObjectPadControl_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ControlKeyDown);
            this.panelMain.ResumeLayout(false);
            this.panelObjectPad.ResumeLayout(false);
            this.panelGrid.ResumeLayout(false);
            this.panelGridBorders.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.filterEditorString)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.filterEditorStringReadOnly)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.filterEditorCombo)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.filterEditorComboReadOnly)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.filterEditorEllipsis)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.filterEditorEllipsisReadOnly)).EndInit();
            this.panelGridHeader.ResumeLayout(false);
            this.panelGridHeader.PerformLayout();
            this.panelNavigation.ResumeLayout(false);
            this.panelBrowser.ResumeLayout(false);
            this.panelBrowserBorders.ResumeLayout(false);
            this.panelAdvancedFilter.ResumeLayout(false);
            this.groupBoxFilter.ResumeLayout(false);
            this.toolStrip.ResumeLayout(false);
            this.toolStrip.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

		}
		#endregion
		#endregion

		#region Methods

		#region Public Methods

		/// <summary>
		/// Apply filter from the grid or/and from the advanced filter
		/// </summary>
		public void FilterGrid()
		{
			// Public way to run the same apply step as the Apply button, F5 and Enter.
			OnApplyFilter();
		}

		public void ClosePropertySheets(SaveOption saveOption)
		{
			// WithSave maps to OK, WithoutSave to Cancel and any other option to None; the result
			// is put on each form before Close so the sheet closes with it. ToArray is needed
			// because each Closed handler removes its form from the list.
			DialogResult dialogResult = SaveOption.WithSave == saveOption ? DialogResult.OK : (SaveOption.WithoutSave == saveOption ? DialogResult.Cancel : DialogResult.None);
			foreach (PropertySheetForm form in _openedPropertySheetForms.ToArray())
			{
				Form frm = form;
				frm.DialogResult = dialogResult;
				frm.Close();
			}
		}
		#endregion

		#region Event raising methods: Overridden
		protected override void OnEnter(EventArgs e)
		{
			base.OnEnter(e);
			// The advanced filter list is rebuilt whenever the control gains focus, so filters
			// changed elsewhere appear without a manager event.
			ObjectPadManager_AdvancedFiltersChanged(this.ObjectPadManager, EventArgs.Empty);
		}
		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			// The one-pixel black border uses Width - 1 and Height - 1 because DrawRectangle with
			// a one-pixel pen covers width + 1 pixels; the full size would put the right and
			// bottom edges outside the control.
			e.Graphics.DrawRectangle(Pens.Black, 0, 0, Width - 1, Height - 1);
		}
		protected override void OnResize(EventArgs e)
		{
			base.OnResize(e);
			// Waits for a handle so the column layout is applied to a created grid, then never
			// runs again.
			if (IsHandleCreated && !_displayColumnsDone)
			{				
				UpdateDisplayColumns();
				_displayColumnsDone = true;
			}
		}
		protected override void OnVisibleChanged(EventArgs e)
		{
			base.OnVisibleChanged(e);
			// Covers the case where OnParentChanged ran before the control sat on a form: once
			// visible, the parent form is captured through the same code.
			if (this._parentForm == null && Visible)
				OnParentChanged(e); // In fact, in OnParentChanged
			if (!_setColumnFocusDone && Visible)
				ParentForm_Shown(_parentForm, EventArgs.Empty);
		}
		protected override void OnParentChanged(EventArgs e)
		{
			base.OnParentChanged(e);
			// When the control moves to a different form, the old form gets its KeyPreview and
			// AcceptButton back and is unhooked before the new form's values are saved and hooked.
			// Moving from form A to form B leaves A as it was before and records B's settings.
			if (this._parentForm != null && this._parentForm != ParentForm)
			{
				this._parentForm.KeyPreview = this._parentFormKeyPreview;
				this._parentForm.AcceptButton = this._parentFormAcceptButton;
				AddRemoveEventHandler_ParentForm(true);
			}
			if (ParentForm != null)
			{
				this._parentForm = ParentForm;
				this._parentFormKeyPreview = this._parentForm.KeyPreview;
				this._parentFormAcceptButton = this._parentForm.AcceptButton;
				AddRemoveEventHandler_ParentForm(false);
			}
		}
		#endregion

		#region Form handling
		private void ParentForm_Activated(object sender, EventArgs e)
		{
			// Activating the parent means the user clicked outside the popup; Hide runs while the
			// dialog is still hooked, so DialogFilter_VisibleChanged handles its result before the
			// reference is dropped.
			if (this._currentFilterDialog != null)
			{
				this._currentFilterDialog.Hide();
				ManageCurrentFilterDialog(null);
			}
		}
		private void ParentForm_Shown(object sender, EventArgs e)
		{
			if (this._setColumnFocusDone)
				return;
			SetFocusOnColumnFilter();
			// Marked done only when the parent is the active form, so focus placed in an inactive
			// window is tried again on a later Shown or VisibleChanged.
			this._setColumnFocusDone = (this._parentForm != null && this._parentForm == Form.ActiveForm);
		}
		private void SetFocusOnColumnFilter()
		{
			if (this.ObjectPadManager == null)
				return;
			// Targets the first visible column whose ColumnDisplay allows filtering and asks for
			// focus on display. It moves to the auto-filter row, focuses the grid and opens that
			// cell's editor. When no editor can take focus the search stops; after the first
			// success it returns.
			foreach (GridColumn gridColumn in this.gridView.VisibleColumns)
			{
				if (gridColumn.Tag is ColumnDisplay)
				{
					ColumnDisplay columnDisplay = (ColumnDisplay)gridColumn.Tag;
					if (columnDisplay.AllowFilter && columnDisplay.FocusedOnDisplay)
					{
						this.gridView.FocusedColumn = gridColumn;
						this.gridView.FocusedRowHandle = GridControl.AutoFilterRowHandle;
						if (this.grid.CanSelect)
							this.grid.Select();
						if (this.grid.CanFocus)
							this.grid.Focus();
						this.gridView.ShowEditor();
						if (this.gridView.ActiveEditor != null && this.gridView.ActiveEditor.CanSelect)
							this.gridView.ActiveEditor.Select();
						if (this.gridView.ActiveEditor == null || !this.gridView.ActiveEditor.CanFocus)
							break;
						this.gridView.ActiveEditor.Focus();
						return;
					}
				}
			}
		}
		#endregion
		
		#region Add/Remove Event Handlers
		/// <summary>
		/// Removal builds new delegates, which works because delegates with the same target and
		/// method compare equal. The wait-form handler is hooked only when the manager is the
		/// concrete ObjectPadManager, since only that type exposes AbortableTask.
		/// </summary>
		private void AddRemoveEventHandlers(bool remove)
		{
			if (this.ObjectPadManager == null)
				return;

			if(remove)
			{
				this.ObjectPadManager.ObjectTableChanged -= new EventHandler(ObjectPadManager_ObjectTableChanged);
				this.ObjectPadManager.ObjectTableRefreshing -= new EventHandler(ObjectPadManager_ObjectTableRefreshing);
				this.ObjectPadManager.ObjectTableRefreshed -= new EventHandler(ObjectPadManager_ObjectTableRefreshed);
				this.ObjectPadManager.TotalObjectsNumberChanged -= new EventHandler(ObjectPadManager_TotalObjectsNumberChanged);
				this.ObjectPadManager.AdvancedFiltersChanged -= new EventHandler(ObjectPadManager_AdvancedFiltersChanged);
				this.ObjectPadManager.AdvancedFilterPadManagerChanged -= new EventHandler(ObjectPadManager_AdvancedFilterPadManagerChanged);
				this.ObjectPadManager.FocusedIdChanged -= new EventHandler(ObjectPadManager_FocusedIdChanged);
				this.ObjectPadManager.SelectedIdsChanged -= new EventHandler(ObjectPadManager_SelectedIdsChanged);
				this.ObjectPadManager.BoldIdsChanged -= new EventHandler(ObjectPadManager_BoldIdsChanged);				
				if (this.ObjectPadManager is ObjectPadManager)
					((ObjectPadManager)ObjectPadManager).AbortableTask.WaitingFormIsRequired -= new EventHandler(ObjectPadControl_WaitingFormIsRequired);
			}
			else
			{
				this.ObjectPadManager.ObjectTableChanged += new EventHandler(ObjectPadManager_ObjectTableChanged);
				this.ObjectPadManager.ObjectTableRefreshing += new EventHandler(ObjectPadManager_ObjectTableRefreshing);
				this.ObjectPadManager.ObjectTableRefreshed += new EventHandler(ObjectPadManager_ObjectTableRefreshed);
				this.ObjectPadManager.TotalObjectsNumberChanged += new EventHandler(ObjectPadManager_TotalObjectsNumberChanged);
				this.ObjectPadManager.AdvancedFiltersChanged += new EventHandler(ObjectPadManager_AdvancedFiltersChanged);
				this.ObjectPadManager.AdvancedFilterPadManagerChanged += new EventHandler(ObjectPadManager_AdvancedFilterPadManagerChanged);
				this.ObjectPadManager.FocusedIdChanged += new EventHandler(ObjectPadManager_FocusedIdChanged);
				this.ObjectPadManager.SelectedIdsChanged += new EventHandler(ObjectPadManager_SelectedIdsChanged);
				this.ObjectPadManager.BoldIdsChanged += new EventHandler(ObjectPadManager_BoldIdsChanged);
				if (this.ObjectPadManager is ObjectPadManager)
					((ObjectPadManager)ObjectPadManager).AbortableTask.WaitingFormIsRequired += new EventHandler(ObjectPadControl_WaitingFormIsRequired);
			}
		}

		/// <summary>
		/// Hooks a new sheet and adds it to the tracked list, or unhooks, disposes and removes it;
		/// the Closed handler and Dispose use the removal path.
		/// </summary>
		private void ManagePropertySheetForm(bool dispose, PropertySheetForm form)
		{
			if (form == null)
				return;
			if (dispose)
			{
				form.ApplyButtonClick -= new EventHandler(FormPropertySheet_ApplyButtonClick);
				form.Closed -= new EventHandler(FormPropertySheet_Closed);
				form.ItemNavigation -= new EventHandler(FormPropertySheet_ItemNavigation);
				form.Dispose();
				if (_openedPropertySheetForms.Contains(form))
					_openedPropertySheetForms.Remove(form);
			}
			else
			{
				form.ApplyButtonClick += new EventHandler(FormPropertySheet_ApplyButtonClick);
				form.Closed += new EventHandler(FormPropertySheet_Closed);
				form.ItemNavigation += new EventHandler(FormPropertySheet_ItemNavigation);
				_openedPropertySheetForms.Add(form);
			}
		}
		private void ManageReportPreviewForm(bool dispose, ReportPreviewForm form)
		{
			if (form == null)
				return;
			if (dispose)
			{
                // FormClosed is raised first, and Closed is unhooked before Close, so closing here
                // cannot call FormReportPreview_Closed and enter this method a second time.
                OnRaiseFormClosed(new FormCloseEventArgs(form));
				form.Closed -= new EventHandler(FormReportPreview_Closed);
				form.Close();
				form.Dispose();
				if (_openedReportPreviewForms.Contains(form))
					_openedReportPreviewForms.Remove(form);
			}
			else
			{
				form.Closed += new EventHandler(FormReportPreview_Closed);
				_openedReportPreviewForms.Add(form);
			}
		}

		/// <summary>
		/// Disposing path: closes the shared snapshot form and disposes its background bitmap.
		/// Showing path: replaces any earlier one with a borderless form that has no taskbar entry,
		/// placed at linkedForm's bounds and painted with a screen copy of it, so the closing sheet
		/// still appears on screen. The form is shown owned by ownerForm.
		/// </summary>
		internal static void ManageFormFocus(bool dispose, Form linkedForm = null, Form ownerForm = null)
		{
			if (dispose)
			{
				if (_formFocus != null)
				{
					if (_formFocus.BackgroundImage != null)
						_formFocus.BackgroundImage.Dispose();
					_formFocus.Close();
					_formFocus.Dispose();
					_formFocus = null;
				}
			}
			else
			{
				if (_formFocus != null)
					ManageFormFocus(true, null, null);
				_formFocus = new Form();
				if (linkedForm != null)
				{
					Bitmap bitmapScreen = new Bitmap(linkedForm.Width, linkedForm.Height);
					using (Graphics g = Graphics.FromImage(bitmapScreen))
						g.CopyFromScreen(linkedForm.Location, Point.Empty, linkedForm.Size);
					_formFocus.BackgroundImage = bitmapScreen;
					_formFocus.Bounds = linkedForm.Bounds;
				}					
				_formFocus.FormBorderStyle = FormBorderStyle.None;
				_formFocus.ShowInTaskbar = false;
				_formFocus.StartPosition = FormStartPosition.Manual;
				_formFocus.Show(ownerForm);
			}
		}

		/// <summary>
		/// Activated hides a stray filter popup; Shown places the first filter-cell focus.
		/// </summary>
		private void AddRemoveEventHandler_ParentForm(bool remove)
		{
			if (this._parentForm == null)
				return;
			if (remove)
			{
				this._parentForm.Activated -= new EventHandler(ParentForm_Activated);
				this._parentForm.Shown -= new EventHandler(ParentForm_Shown);
			}
			else
			{
				this._parentForm.Activated += new EventHandler(ParentForm_Activated);
				this._parentForm.Shown += new EventHandler(ParentForm_Shown);
			}
		}

		/// <summary>
		/// Keeps exactly one dialog hooked: the previous one is unhooked before the new one, or
		/// null, is stored.
		/// </summary>
		private void ManageCurrentFilterDialog(FilterDialogBase filterDialogBase)
		{
			if (this._currentFilterDialog != null)
				this._currentFilterDialog.VisibleChanged -= new System.EventHandler(DialogFilter_VisibleChanged);
			this._currentFilterDialog = filterDialogBase;
			if (this._currentFilterDialog != null)
				this._currentFilterDialog.VisibleChanged += new System.EventHandler(DialogFilter_VisibleChanged);
		}

		private void ManageButtonAddSplit(bool dispose, TypeDisplay? newTypeDisplay, bool isChecked)
		{
			if (dispose)
			{
				// The items are copied to an array first because removing them while iterating the
				// live collection would change it. Every item is treated as a ToolStripMenuItem,
				// which holds since only this method adds items.
				if (this.buttonAddSplit.DropDownItems.Count > 0)
				{
					ToolStripMenuItem[] itemsToRemove = new ToolStripMenuItem[this.buttonAddSplit.DropDownItems.Count];
					this.buttonAddSplit.DropDownItems.CopyTo(itemsToRemove, 0);
					foreach (ToolStripMenuItem item in itemsToRemove)
					{
						this.buttonAddSplit.DropDownItems.Remove(item);
						item.Click -= new EventHandler(DropDownMenuTypeClick);
						item.Dispose();
					}
				}
			}
			else
			{
				if (newTypeDisplay.HasValue)
				{
					// The item text is the type's singular name and its Tag holds the Type that
					// OnAdd passes to AddNewObject.
					ToolStripMenuItem newMenuItem = new ToolStripMenuItem(newTypeDisplay.Value.SingularText);
					newMenuItem.Click += new EventHandler(DropDownMenuTypeClick);
					newMenuItem.Tag = newTypeDisplay.Value.Type;
					newMenuItem.Checked = isChecked;
					this.buttonAddSplit.DropDownItems.Add(newMenuItem);
				}
			}
		}
		#endregion

		#region Manage ObjectPadManager
		private void ObjectPadControl_WaitingFormIsRequired(object sender, EventArgs e)
		{
			Form ownerForm = this.FindForm();
			if (ownerForm != null)
			{
				// The cast relies on this handler being hooked only for an ObjectPadManager's
				// AbortableTask; the waiting form takes the manager's message and the owner form's
				// icon and caption.
				AbortableTask at = (AbortableTask)sender;
				at.WaitingFormMessage = ((ObjectPadManager)this.ObjectPadManager).WaitingMessage;
				at.WaitingFormOwner = ownerForm;
				at.WaitingFormIcon = ownerForm.Icon;
				at.WaitingFormCaption = ownerForm.Text;
			}
		}

		private void ObjectPadManager_ObjectTableChanged(object sender, EventArgs e)
		{
			// Reinitialize
			_ascendingSortedColumns.Clear();
			_descendingSortedColumns.Clear();

			if(this.ObjectPadManager == null)
			{
				this.grid.DataSource = null;
				this.gridView.PopulateColumns();
			}
			else
			{
				this.grid.DataSource = this.ObjectPadManager.ObjectTable;
				this.gridView.PopulateColumns();
				UpdateDisplayColumns();
				ColumnSort[] columnsToSort = this.ObjectPadManager.GetDefaultColumnsToSort();
                if (columnsToSort != null && columnsToSort.Length > 0)
                {
                    foreach (ColumnSort columnToSort in columnsToSort)
                    {
                        if (columnToSort != null)
                        {
                            GridColumn gridColumn = this.gridView.Columns[columnToSort.ColumnName];
                            // A default sort is used only when its column exists, is visible and
                            // allows sorting. Without multi-sort the loop stops at the first
                            // accepted entry, so defaults [Name ascending, Date descending] keep
                            // only Name ascending.
                            if (gridColumn != null && gridColumn.Visible && (!(gridColumn.Tag is ColumnDisplay) || ((ColumnDisplay)gridColumn.Tag).AllowSort))
                            {
                                if (columnToSort.SortDirection == ListSortDirection.Ascending)
                                    _ascendingSortedColumns.Add(gridColumn);
                                else if(columnToSort.SortDirection == ListSortDirection.Descending)
                                    _descendingSortedColumns.Add(gridColumn);
                                if (!this.ObjectPadManager.AllowMultiSort)
                                    break;
                            }
                        }
                    }
                }
                // Runs even with no defaults, so the manager always gets the current sort and
                // focus and selection are pushed back.
                UpdateSort();
			}
		}

		private void ObjectPadManager_ObjectTableRefreshing(object sender, EventArgs e)
		{
			_dataIsRefreshing = true;
			// Holding grid updates while rows are replaced avoids a redraw per row; focus and
			// selection are replayed afterwards because row positions may have changed.
			this.gridView.BeginDataUpdate();
		}

		private void ObjectPadManager_ObjectTableRefreshed(object sender, EventArgs e)
		{
			this.gridView.EndDataUpdate();
			_dataIsRefreshing = false;
			ObjectPadManager_FocusedIdChanged(this, EventArgs.Empty);
			ObjectPadManager_SelectedIdsChanged(this, EventArgs.Empty);
		}

		private void ObjectPadManager_TotalObjectsNumberChanged(object sender, EventArgs e)
		{
			UpdateGridHeaderFooter();
		}

		private void ObjectPadManager_AdvancedFiltersChanged(object sender, EventArgs e)
		{
			// Order of next instructions is important, when too many advancedFilters.
			IAdvancedFilter[] _advancedFilters = ObjectPadManager == null ? null : ObjectPadManager.AdvancedFilters;
			object _oldSelectedObject = oneToOneRelationFilter.SelectedObject;
			// The selection is read before the list is refilled and assigned back afterwards.
			oneToOneRelationFilter.FillValuesList(_advancedFilters);
			oneToOneRelationFilter.SelectedObject = _oldSelectedObject;
		}

		private void ObjectPadManager_AdvancedFilterPadManagerChanged(object sender, EventArgs e)
		{
			// Removed before it is added so repeated calls from the setter and manager events
			// never leave two subscriptions.
			oneToOneRelationFilter.BrowseButtonClicked -= new EventHandler(oneToOneRelationFilter_BrowseButtonClicked);
			if (ObjectPadManager != null && ObjectPadManager.AdvancedFilterPadManager != null)
				oneToOneRelationFilter.BrowseButtonClicked += new EventHandler(oneToOneRelationFilter_BrowseButtonClicked);
			else
				oneToOneRelationFilter.BrowseButtonClicked -= new EventHandler(oneToOneRelationFilter_BrowseButtonClicked);
		}

		private void ObjectPadManager_FocusedIdChanged(object sender, EventArgs e)
		{
			if(this.ObjectPadManager == null || this.ObjectPadManager.ObjectTable == null)
				return;
			// FindRow returns -1 for a null id or an id not on the grid, which falls to the
			// InvalidRowHandle branch below.
			int focusedRow = FindRow(this.ObjectPadManager.FocusedId);
            // Focus moves to the found row only when it exists, differs from the current focus,
            // and no refresh is running. A row that is already focused keeps its focus. In every
            // other case focus goes to InvalidRowHandle.
            if (focusedRow >= 0 && focusedRow < ObjectPadManager.ObjectTable.Rows.Count && !_dataIsRefreshing)
            {
                if (gridView.FocusedRowHandle != focusedRow)
                    gridView.FocusedRowHandle = focusedRow;
            }
            else
                gridView.FocusedRowHandle = GridControl.InvalidRowHandle;
			// The browser reloads only if the focused id differs from the one already shown.
			UpdateBrowser();
			UpdateGridHeaderFooter();
		}

		private void ObjectPadManager_SelectedIdsChanged(object sender, EventArgs e)
		{
			// The flag keeps each SelectRow below from sending a partial selection to the manager
			// through gridView_SelectionChanged.
			_dataIsRefreshing = true;
			this.gridView.ClearSelection();
			if(this.ObjectPadManager != null && this.ObjectPadManager.SelectedIds != null && this.ObjectPadManager.SelectedIds.Length > 0 && this.gridView.DataRowCount > 0)
			{
				this.gridView.BeginSelection();
				foreach(object id in this.ObjectPadManager.SelectedIds)
				{
					int row = FindRow(id);
					if(row >= 0)
						this.gridView.SelectRow(row);
				}
				this.gridView.EndSelection();
			}
			// With data present, the focused row is selected when none of the manager's ids
			// matched, so a selection always exists.
			if(this.gridView.SelectedRowsCount == 0 && this.gridView.DataRowCount > 0)
				this.gridView.SelectRow(this.gridView.FocusedRowHandle);
			_dataIsRefreshing = false;

			// The selection the grid really ended with is sent back to the manager. Ids [7, 99]
			// where 99 is not on the grid leave the manager with [7].
			UpdateSelectedIds();
			UpdateGridHeaderFooter();
		}

		private void ObjectPadManager_BoldIdsChanged(object sender, EventArgs e)
		{
			// Bold ids are copied locally for gridView_CustomDrawCell; ArrayList.Contains compares
			// with Equals, so boxed ids match by value. RefreshData causes the redraw.
			this._boldIds.Clear();
			if(this.ObjectPadManager != null && this.ObjectPadManager.BoldIds != null)
				this._boldIds.AddRange(this.ObjectPadManager.BoldIds);
			this.gridView.RefreshData();
		}

		private void OnOpen()
		{
			// After each sheet closes, a requested next or previous item moves the grid selection
			// and the loop opens the sheet again; this relies on modal sheets blocking inside
			// OnOpenInternal.
			bool loop = true;
			while (loop)
			{
				OnOpenInternal();
				if (PropertySheetControl.RequestedItem == PropertySheetControl.RequestedItemType.None)
					loop = false;
				else
					ActivateRequestedItem();
			}
		}
		private void OnOpenInternal()
		{
			if(this.ObjectPadManager == null || this.ObjectPadManager.SelectedIds == null || this.ObjectPadManager.SelectedIds.Length == 0)
				return;
			// With opening disabled, Open or double-click presses the parent form's accept button
			// instead.
			if (!this.ObjectPadManager.OpenEnabled)
			{
				if (this.ParentForm.AcceptButton != null)
					this.ParentForm.AcceptButton.PerformClick();
				return;
			}
			if (!IsIdPropertyOK)
				return;
			// Several selected objects are opened together only when the manager allows mass
			// edition; otherwise a warning shows and nothing opens.
			if (this.ObjectPadManager.SelectedIds.Length > 1 && !this.ObjectPadManager.AllowMassiveEdition)
			{
				string caption = Localization.GetText(Properties.Resources.ControlObjectPad_Inventory, "ObjectPadControl_Inventory");
				if (this.ParentForm is SecondaryWindowForm && ((SecondaryWindowForm)this.ParentForm).Manager != null) // Standard test
					caption = ((SecondaryWindowForm)this.ParentForm).Manager.TitleText;
				StandardMessageBox.Show((IWin32Window)this.ParentForm,
                    Localization.GetText(Properties.Resources.ControlObjectPad_NotMoreThanOne, "ObjectPadControl_NotMoreThanOne"),
					caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, String.Empty);
				return;
			}
			
			// A fresh key per call lets nested operations each put back the cursor they found.
			Guid guid = Guid.NewGuid();
			SetWaitCursor(guid);

			try
			{
				ArrayList arrayList = new ArrayList(this.ObjectPadManager.SelectedIds.Length);
				foreach (object selectedId in this.ObjectPadManager.SelectedIds)
				{

					IStorableObject storableObject = this.ObjectPadManager.GetObject(selectedId);
					if (storableObject != null)
						arrayList.Add(storableObject);
				}
				if (arrayList.Count == 0)
				{
					RestoreCursor(guid);
					return;
				}
				Type type = null;
				// Runtime types are compared against the first one, so for [Person, Person,
				// Company] the warning appears at Company and no sheet opens; objects that failed
				// to load were already skipped.
				foreach (Type arrayListElementType in Type.GetTypeArray(arrayList.ToArray()))
				{
					if (type == null)
						type = arrayListElementType;
					if (arrayListElementType != type)
					{
						string caption = Localization.GetText(Properties.Resources.ControlObjectPad_Inventory, "ObjectPadControl_Inventory");
						if (this.ParentForm is SecondaryWindowForm && ((SecondaryWindowForm)this.ParentForm).Manager != null) // Standard test
							caption = ((SecondaryWindowForm)this.ParentForm).Manager.TitleText;
						RestoreCursor(guid);
						StandardMessageBox.Show((IWin32Window)this.ParentForm,
                            Localization.GetText(Properties.Resources.ControlObjectPad_NotOfTheSameType, "ObjectPadControl_NotOfTheSameType"),
                            caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, String.Empty);
						return;
					}
				}
				
				// True only while this sheet is shown, which tells ShowPropertySheet to keep item
				// navigation; add and duplicate open sheets without it.
				this._editingMode = true;
				ShowPropertySheet(arrayList.ToArray(typeof(IStorableObject)) as IStorableObject[]);
				this._editingMode = false;
			}
			finally
			{
				RestoreCursor(guid);
			}
		}

		private bool _editingMode = false;
		///Distinguish between two behaviours: with/without navigation between items.
		private bool _navigating = false;
		private void ShowPropertySheet(IStorableObject[] storableObjects)
		{
			// Set wait cursor
			Guid guid = Guid.NewGuid();
			SetWaitCursor(guid);
			
			// Find and create the property sheet
			Size propertySheetFormSize = Size.Empty;
			// The sheet control and its preferred size are chosen by the first object's id, even
			// when several objects are edited.
			PropertySheetControl propertySheetControl = this.ObjectPadManager.GetPropertySheetControl(storableObjects[0].UniqueId, out propertySheetFormSize);
			if(propertySheetControl != null)
			{
				// Prepare property sheet for adding or editing
				if (!this._editingMode)
					propertySheetControl.AllowItemNavigation = false;

				// Set the selected objects
				PropertySheetForm propertySheetForm = new PropertySheetForm(storableObjects);
				propertySheetForm.WindowState = ObjectPadManager.PropertySheetWindowState;
				if (storableObjects.Length > 0)
				{
					propertySheetForm.PropertySheetControl = propertySheetControl;
					if(propertySheetForm.PropertySheetControl.AllowItemNavigation)
					{
						// Next and Previous follow the first selected row: on row 0 of 10 only
						// Next is enabled, on row 9 only Previous.
						int focusedRow = this.gridView.GetSelectedRows()[0];
						propertySheetForm.PropertySheetControl.NextEnabled = (focusedRow < this.gridView.RowCount - 1);
						propertySheetForm.PropertySheetControl.PreviousEnabled = (focusedRow > 0);
					}
					if (propertySheetFormSize != Size.Empty)
						propertySheetForm.Size = propertySheetFormSize;
				}
				
				// Set positionning
				if (PropertySheetForm.BoundsToRestore == Rectangle.Empty)
				{
					// Placement priority: bounds saved by item navigation, then for the first
					// sheet the manager's location or screen centre, then the system default
					// location for any further sheet.
					if (_openedPropertySheetForms.Count == 0)
					{
						if (ObjectPadManager.PropertySheetLocation != Point.Empty)
						{
							propertySheetForm.StartPosition = FormStartPosition.Manual;
							propertySheetForm.Location = ObjectPadManager.PropertySheetLocation;
						}
						else
						{
							propertySheetForm.StartPosition = FormStartPosition.CenterScreen;
						}
					}
					else
					{
						propertySheetForm.StartPosition = FormStartPosition.WindowsDefaultLocation;
					}
				}
				else
				{
					propertySheetForm.StartPosition = FormStartPosition.Manual;
					propertySheetForm.Bounds = PropertySheetForm.BoundsToRestore;
				}

				// Reinitialize navigation management
				PropertySheetControl.RequestedItem = PropertySheetControl.RequestedItemType.None;
				// The navigation statics are reset after being read, so the next close starts with
				// no request unless the new sheet sets one.
				PropertySheetForm.UniqueIdForNavigation = null;
				PropertySheetForm.BoundsToRestore = Rectangle.Empty;

				// Handle events
				ManagePropertySheetForm(false, propertySheetForm);
				propertySheetForm.CreateControl();

				// Find parent form
				Form parentForm = this.FindForm();
				if (parentForm != null)
					propertySheetForm.Owner = parentForm;

				// Raise event
				this.OnRaiseFormOpening(new FormOpenEventArgs(propertySheetForm));
					
				// Show form
				if (!this._navigating)
					this._navigating = true;
				// For modal sheets the cursor is normal during the dialog and the wait cursor
				// comes back afterwards; DoEvents lets pending messages run before the cursor is
				// restored. Only modeless sheets raise FormOpened.
				if (propertySheetForm.PropertySheetControl.ShowAsModalDialog)
				{
					RestoreCursor(guid);
					propertySheetForm.ShowDialog(parentForm);
					SetWaitCursor(guid);
					Application.DoEvents();
				}
				else
				{
					propertySheetForm.Show(this.FindForm());
					OnRaiseFormOpened(new FormOpenEventArgs(propertySheetForm));
				}
			}
			
			// Restore cursor
			RestoreCursor(guid);
		}

		private void FormPropertySheet_ItemNavigation(object sender, EventArgs e)
		{
			// Handles a navigation request raised by a sheet that is still open; it moves the
			// selection and opens the sheet for the newly selected row.
			ActivateRequestedItem();
			OnOpen();
		}

		private void ActivateRequestedItem()
		{
			// Find requested row
			int focusedRow = FindRow(PropertySheetForm.UniqueIdForNavigation);
			// The row of the item navigated from, plus or minus one: if that item is on row 4,
			// Next focuses and selects row 5. The selection change reaches the manager through
			// gridView_SelectionChanged, so the next open reads the new id.
			focusedRow += (PropertySheetControl.RequestedItemType.Next == PropertySheetControl.RequestedItem ? 1 : -1);

			// Set focus and selection on it
			this.gridView.ClearSelection();
			this.gridView.FocusedRowHandle = this.gridView.GetRowHandle(focusedRow);
			this.gridView.SelectRow(focusedRow);
		}

		private void FormPropertySheet_Closed(object sender, EventArgs e)
		{
			if (sender is PropertySheetForm)
			{
				PropertySheetForm propertySheetForm = (PropertySheetForm)sender;

				// Raise event
				OnRaiseFormClosed(new FormCloseEventArgs(propertySheetForm));

				// Save
				if (PropertySheetControl.RequestedItemType.None == PropertySheetControl.RequestedItem)
				{
					// Data is refreshed and navigation ends only when the sheet closed without a
					// next or previous request.
					this.ObjectPadManager.RefreshData();
					this._navigating = false;
				}
                
                if (propertySheetForm.Modal && PropertySheetControl.RequestedItemType.None != PropertySheetControl.RequestedItem)
                {
                    // A modal sheet closing for navigation leaves its screen copy behind, owned by
                    // the parent, until the next sheet replaces it; otherwise the owner is
                    // reactivated.
                    ManageFormFocus(false, propertySheetForm, this.ParentForm);
                }
                else if (propertySheetForm.Modal && propertySheetForm.Owner != null)
				{
					propertySheetForm.Owner.Activate();
				}

				// Free resources
				if (propertySheetForm.PropertySheetControl != null)
				{
					propertySheetForm.PropertySheetControl.Dispose();
					propertySheetForm.PropertySheetControl = null;
				}
				// The sheet's control is disposed first, then the form is unhooked, disposed and
				// dropped from the list.
				ManagePropertySheetForm(true, propertySheetForm);
			}
		}
		private void FormPropertySheet_ApplyButtonClick(object sender, EventArgs e)
		{
			// Apply refreshes the grid only when no navigation is in progress, as set by
			// ShowPropertySheet.
			if (!this._navigating && this.ObjectPadManager != null)
				this.ObjectPadManager.RefreshData();
		}

		private void OnAdd()
		{
			// Needs at least one type item; the checked item's Tag gives the Type, and null is
			// passed if none is checked.
			if(this.ObjectPadManager == null || this.buttonAddSplit.DropDownItems.Count == 0 || !this.ObjectPadManager.AddEnabled)
				return;

			// Set wait cursor
			Guid guid = Guid.NewGuid();
			SetWaitCursor(guid);

			// Get category
			Type type = null;
			foreach (ToolStripMenuItem item in this.buttonAddSplit.DropDownItems)
			{
				if (item.Checked)
				{
					type = item.Tag as Type;
					break;
				}
			}

			// Create new object and its property sheet, refresh new object and select it
			IStorableObject storableObject = ObjectPadManager.AddNewObject(type);
			if(storableObject != null)
			{
				ObjectPadManager.RefreshData();
				UpdateObjectPadActions(this.buttonApplyFilter.Enabled);
				UpdateBrowser();
				UpdateGridHeaderFooter();
				// The new object is found and selected before its sheet opens, and again
				// afterwards because closing the sheet refreshes the data and the row may have
				// moved.
				int focusedRow = FindRow(storableObject.UniqueId);
				if(focusedRow != -1)
				{
					this.gridView.FocusedRowHandle = focusedRow;
					this.gridView.ClearSelection();
					this.gridView.SelectRow(focusedRow);
				}
				ShowPropertySheet(new IStorableObject[] {storableObject});
				focusedRow = FindRow(storableObject.UniqueId);
				if(focusedRow != -1)
				{
					this.gridView.FocusedRowHandle = focusedRow;
					this.gridView.ClearSelection();
					this.gridView.SelectRow(focusedRow);
				}
			}

			// Reset cursor
			RestoreCursor(guid);
		}
		private void OnDuplicate()
		{
			if(this.ObjectPadManager == null || this.ObjectPadManager.FocusedObject == null || !this.ObjectPadManager.DuplicateEnabled)
				return;

			// Set wait cursor
			Guid guid = Guid.NewGuid();
			SetWaitCursor(guid);

			// Duplicate object, and show its property sheet
			if(this.ObjectPadManager.FocusedObject != null)
			{
				// The clone is saved before its sheet opens, so the copy is already stored even if
				// the sheet is then cancelled; clones that are not IStorableObject are dropped.
				object newObject = this.ObjectPadManager.FocusedObject.Clone();
				if(newObject is IStorableObject)
				{
					((IStorableObject)newObject).Save();
					ObjectPadManager.RefreshData();
					UpdateObjectPadActions(this.buttonApplyFilter.Enabled);
					UpdateBrowser();
					UpdateGridHeaderFooter();
					int focusedRow = FindRow(((IStorableObject)newObject).UniqueId);
					if (focusedRow != -1)
					{
						this.gridView.FocusedRowHandle = focusedRow;
						this.gridView.ClearSelection();
						this.gridView.SelectRow(focusedRow);
					}
					ShowPropertySheet(new IStorableObject[] { (IStorableObject)newObject });
					focusedRow = FindRow(((IStorableObject)newObject).UniqueId);
					if (focusedRow != -1)
					{
						this.gridView.FocusedRowHandle = focusedRow;
						this.gridView.ClearSelection();
						this.gridView.SelectRow(focusedRow);
					}
				}
			}
			
			// Reset cursor
			RestoreCursor(guid);
		}
		private void OnDelete()
		{
			if(this.ObjectPadManager == null || this.ObjectPadManager.SelectedIds == null || this.ObjectPadManager.SelectedIds.Length == 0 || !this.ObjectPadManager.DeleteEnabled)
				return;
			string caption = Localization.GetText(Properties.Resources.ControlObjectPad_Inventory, "ObjectPadControl_Inventory");
			if (this.ParentForm is SecondaryWindowForm && ((SecondaryWindowForm)this.ParentForm).Manager != null) // Standard test
				caption = ((SecondaryWindowForm)this.ParentForm).Manager.TitleText;
			if (StandardMessageBoxButtons.Yes == StandardMessageBox.Show((IWin32Window)this.ParentForm, Localization.GetText(Properties.Resources.ControlObjectPad_ReallyDelete, "ObjectPadControl_ReallyDelete"),
                caption, MessageBoxButtons.YesNo, MessageBoxIcon.Question, string.Empty))
			{
				// Set wait cursor
				Guid guid = Guid.NewGuid();
				SetWaitCursor(guid);
	
				// Delete objects
				bool delete = false;
				// Every selected id that still loads is deleted, and the grid is refreshed once at
				// the end only if at least one was deleted.
				foreach (object id in ObjectPadManager.SelectedIds)
				{
					IStorableObject storableObject = ObjectPadManager.GetObject(id);
					if(storableObject != null)
					{
						storableObject.Delete();
						delete = true;
					}
				}
				// Refresh if at least on object has been deleted
				if(delete)
				{
					ObjectPadManager.RefreshData();
					UpdateObjectPadActions(this.buttonApplyFilter.Enabled);
					UpdateBrowser();
					UpdateGridHeaderFooter();
				}
				// Reset cursor
				RestoreCursor(guid);
			}
		}
		private void OnUpdateAdditionalFilters()
		{
			if (this.ObjectPadManager != null)
			{
				// Set wait cursor
				Guid guid = Guid.NewGuid();
				SetWaitCursor(guid);

				// Hide eventual editor
                gridView.HideEditor();

				// Open additionalFilters dialog
				using (SecondaryWindowForm additionalFilterDialog = new SecondaryWindowForm())
				{
					// Each dialog hosts a new control from the manager. On OK only the updated
					// filters are stored and Apply is enabled; nothing is filtered until Apply
					// runs.
					additionalFilterDialog.UserControl = this.ObjectPadManager.GetAdditionalFiltersControl();
					additionalFilterDialog.Manager.TitleIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.Filter-Add");
					additionalFilterDialog.Manager.TitleText = Localization.GetText(Properties.Resources.ControlObjectPad_AdditionalFilters, "ObjectPadControl_AdditionalFilters");
					additionalFilterDialog.UserControlHeader = this.ObjectPadManager.MyTypeDisplay.PluralText;
					additionalFilterDialog.Manager.DefinitionImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Filter-Add");
					additionalFilterDialog.Manager.DefinitionText = Localization.GetText(Properties.Resources.ControlObjectPad_AdditionalFiltersDefinition, "ObjectPadControl_AdditionalFiltersDefinition");
					if (this.ParentForm is SecondaryWindowForm && ((SecondaryWindowForm)this.ParentForm).Manager != null)
					{
						ISecondaryWindowManager sm = ((SecondaryWindowForm)this.ParentForm).Manager;
						additionalFilterDialog.Manager.UseTouchScreenExtension = sm.UseTouchScreenExtension;
					}
                    additionalFilterDialog.CreateControl();

                    Form parentForm = this.FindForm();
                    if (parentForm != null)
                        additionalFilterDialog.Owner = parentForm;

                    RestoreCursor(guid);
                    additionalFilterDialog.ShowDialog(parentForm);
					SetWaitCursor(guid);
					Application.DoEvents();

					// Update filter with search dialog additionalFilters
					if (additionalFilterDialog.DialogResult == DialogResult.OK)
					{
						this._lastAdditionalFilters = ObjectPadManager.GetUpdatedAdditionalFilters();
						UpdateObjectPadActions(true);
						UpdateGridHeaderFooter();
					}
					OnRaiseFormClosed(new FormCloseEventArgs(additionalFilterDialog));
					additionalFilterDialog.Close();
					additionalFilterDialog.Dispose();
				}

				// Reset cursor
				RestoreCursor(guid);
			}
		}
		private void OnApplyFilter()
		{
			if (this.ObjectPadManager == null || this.ObjectPadManager.ObjectTable == null)
				return;

			// Set wait cursor
			Guid guid = Guid.NewGuid();
			SetWaitCursor(guid);
			
			// The editing state is read before the editor is hidden so the cell can be reopened,
			// with the caret at the end of the text, after the filter runs.
			bool isEditing = gridView.IsEditing;
			gridView.HideEditor();
			bool resetEnabled = false;
			// Apply filter from IAdvancedFilter
			if (oneToOneRelationFilter.SelectedObject is IAdvancedFilter)
			{
				this.ObjectPadManager.ApplyFilter(oneToOneRelationFilter.SelectedObject as IAdvancedFilter, out resetEnabled);
			}
			// Apply filter from grid filters
			else
			{
				List<ColumnFilter> columnFilters = new List<ColumnFilter>(this.gridView.Columns.Count);
				foreach (GridColumn gridColumn in this.gridView.Columns)
				{
					if (_filterValues.ContainsKey(gridColumn.FieldName))
						columnFilters.Add(new ColumnFilter(gridColumn.FieldName, _filterValues[gridColumn.FieldName]));
					else if (this.gridView.GetFilterValue(gridColumn) != null)
					{
						object obj = this.gridView.GetFilterValue(gridColumn);
						if (obj is string && obj as string == string.Empty)
							obj = null;
						if (obj != null)
							columnFilters.Add(new ColumnFilter(gridColumn.FieldName, obj));
					}
				}
				if (this.ObjectPadManager.AllowAdditionalFilters)
					ObjectPadManager.ApplyFilter(columnFilters.ToArray(), _lastAdditionalFilters, out resetEnabled);
				else
					ObjectPadManager.ApplyFilter(columnFilters.ToArray(), out resetEnabled);
			}

			// Update grid widget according to new filter
			UpdateLabelPages();
			// The manager's out flag becomes Apply's new enabled state.
			UpdateObjectPadActions(resetEnabled);
			UpdateGridHeaderFooter();

			if (isEditing)
			{
				gridView.ShowEditor();
				if (gridView.ActiveEditor is TextEdit)
				{
					TextEdit t = (TextEdit)gridView.ActiveEditor;
					t.SelectionStart = t.Text.Length;
				}
			}

			// Reset cursor
			RestoreCursor(guid);
		}

        private void UpdateLabelPages()
        {
            try
            {
                if(labelPages.InvokeRequired)
                {
                    labelPages.Invoke(new MethodInvoker(this.UpdateLabelPages));
                    return;
                }
                // Twice the measured width of "/" plus the page total: if "/12" measures 15 pixels
                // the label gets 30. The resize then recentres the paging buttons. The call is
                // marshalled to the UI thread, and any exception leaves the width unchanged.
                using (Graphics g = Graphics.FromHwnd(labelPages.Handle))
                    labelPages.Width = (int)(2.0f * g.MeasureString("/" + ObjectPadManager.TotalPagesNumber.ToString(), labelPages.Font).Width);
            }
            catch
            {
            }
        }

		private void OnResetFilter()
		{
			// Clears the view filter, the filter-row table, the dialog values and the additional
			// filters, and repaints the filter row so the cleared cells show.
			this.gridView.ActiveFilter.Clear();
			this.gridView.ClearColumnsFilter();
            this.gridView.RefreshRow(GridControl.AutoFilterRowHandle);
			this._filterValues.Clear();
			this._lastAdditionalFilters = null;
			
			// Set No advanced filter if AF visible (else no chance to See Del)
			if(this.splitterAdvancedFilter.Visible && oneToOneRelationFilter.SelectedObject != null)
				oneToOneRelationFilter.SelectedObject = null;
			// The cleared state is applied at once and focus goes back to the first filter cell.
			OnApplyFilter();
			SetFocusOnColumnFilter();
		}

		/// <summary>
		/// Sort columns from descending and ascending columns to object pad
		/// </summary>
		private void UpdateSort()
		{
			// Entries are keyed by visible index, so priority follows left-to-right column order
			// rather than click order. Date at index 3 ascending clicked before Name at index 1
			// descending gives [Name descending, Date ascending].
			if(this.ObjectPadManager == null || this.ObjectPadManager.ObjectTable == null)
				return;
			SortedList sortedList = new SortedList(this.gridView.Columns.Count);
			foreach (GridColumn gridColumn in _ascendingSortedColumns)
				if (gridColumn.FieldName.Length > 0)
					sortedList.Add(gridColumn.VisibleIndex, new ColumnSort(gridColumn.FieldName, ListSortDirection.Ascending));
			foreach (GridColumn gridColumn in _descendingSortedColumns)
				if (gridColumn.FieldName.Length > 0)
					sortedList.Add(gridColumn.VisibleIndex, new ColumnSort(gridColumn.FieldName, ListSortDirection.Descending));
			sortedList.TrimToSize();
			ColumnSort[] columnSorts = new ColumnSort[sortedList.Count];
			sortedList.Values.CopyTo(columnSorts, 0);
			ObjectPadManager.ApplySort(columnSorts);
			UpdateFocusedId();					// if UpdateFocusedId after UpdateSelectedIds we have an infiniteloop
			UpdateSelectedIds();
			// After sorting, the object at each row handle may differ, so focus and selection ids
			// are pushed again and the last selected row is scrolled into view.
			this.SetLastSelectedRowToVisible();
		}

		/// <summary>
		/// Update GridView according to display table from ObjectPad
		/// </summary>
		private void UpdateDisplayColumns()
		{
			if(ObjectPadManager == null)
				return;
			// Columns not listed by the manager are hidden; listed ones get caption, custom
			// format, width and a filter editor, and DevExpress sorting is turned off everywhere.
			ColumnDisplay[] columnDisplays = ObjectPadManager.GetColumnsToDisplay();
			if (columnDisplays == null || columnDisplays.Length == 0)
				return;
			foreach(GridColumn gridColumn in this.gridView.Columns)
			{
				gridColumn.OptionsColumn.AllowSort = DefaultBoolean.False;
				ColumnDisplay columnDisplay = null;
				foreach(ColumnDisplay columnDisplay0 in columnDisplays)
				{
					if (gridColumn.FieldName != null && gridColumn.FieldName.Length > 0 && gridColumn.FieldName == columnDisplay0.ColumnName)
					{
						columnDisplay = columnDisplay0;
						break;
					}
				}
				if(columnDisplay != null)
				{
					gridColumn.Tag = columnDisplay;
					gridColumn.Visible = true;
					gridColumn.Caption = columnDisplay.Caption;
					gridColumn.DisplayFormat.FormatType = FormatType.Custom;
					gridColumn.DisplayFormat.FormatString = columnDisplay.Format;
					gridColumn.Width = columnDisplay.Width;
					gridColumn.OptionsFilter.ImmediateUpdateAutoFilter = false;
					gridColumn.OptionsFilter.AllowAutoFilter = true;
					// Editor choice: an ObjectFilterDialog gives a combo, any other dialog gives
					// an ellipsis, no dialog with string filtering gives plain text, and each has
					// a read-only form when string filtering is off. No dialog and no string
					// filtering, or AllowFilter false, keeps this read-only editor.
					gridColumn.ColumnEdit = this.filterEditorStringReadOnly;
					if(columnDisplay.AllowFilter)
					{
						FilterDialogBase filterDialog = ObjectPadManager.GetFilterDialog(columnDisplay.ColumnName);
						if (filterDialog is ObjectFilterDialog && columnDisplay.AllowFilterString)
							gridColumn.ColumnEdit = this.filterEditorCombo;
						else if (filterDialog is ObjectFilterDialog && !columnDisplay.AllowFilterString)
							gridColumn.ColumnEdit = this.filterEditorComboReadOnly;
						else if (filterDialog != null && columnDisplay.AllowFilterString)
							gridColumn.ColumnEdit = this.filterEditorEllipsis;
						else if (filterDialog != null && !columnDisplay.AllowFilterString)
							gridColumn.ColumnEdit = this.filterEditorEllipsisReadOnly;
						else if (columnDisplay.AllowFilterString) // no filter dialog
							gridColumn.ColumnEdit = this.filterEditorString;
					}
				}
				else
				{
					gridColumn.Visible = false;
				}
			}
		}

		/// <summary>
		/// Update objects header footer - total
		/// </summary>
		private void UpdateGridHeaderFooter()
		{
			// Parts joined by "  -  ": plural type name, total, page row count when paging is on,
			// selection count when more than one row is selected, filtered count, then the
			// advanced filter's text or the additional filters' description.
			StringBuilder builder = new StringBuilder();
			builder.Append(this.ObjectPadManager != null ? this.ObjectPadManager.MyTypeDisplay.PluralText : string.Empty);
			builder.Append("  -  ");
            builder.Append(Localization.GetText(Properties.Resources.ControlObjectPad_Total, "ObjectPadControl_Total"));
			builder.Append(": ");
			builder.Append(this.ObjectPadManager == null ? "0" : this.ObjectPadManager.TotalObjectsNumber.ToString());
			if (this.ObjectPadManager != null && this.ObjectPadManager.AllowNavigation)
			{
				builder.Append("  -  ");
				builder.Append(Localization.GetText(Properties.Resources.ControlObjectPad_Page, "ObjectPadControl_Page"));
				builder.Append(": ");
				builder.Append(this.gridView.DataRowCount);
			}
			if (this.gridView.SelectedRowsCount > 1)
			{
				builder.Append("  -  ");
				builder.Append(Localization.GetText(Properties.Resources.ControlObjectPad_Selection, "ObjectPadControl_Selection"));
				builder.Append(": ");
				builder.Append(this.gridView.SelectedRowsCount);
			}
			builder.Append("  -  ");
			builder.Append(Localization.GetText(Properties.Resources.ControlObjectPad_Filter, "ObjectPadControl_Filter"));
			builder.Append(": ");
			builder.Append(this.ObjectPadManager == null ? "0" : this.ObjectPadManager.FilteredObjectsNumber.ToString());
			
			// Advanced filter or additional filters
			if (oneToOneRelationFilter.SelectedObject != null)
			{
				builder.Append("  -  ");
				builder.Append(oneToOneRelationFilter.SelectedObject.ToString());
			}
			else if (ObjectPadManager != null && ObjectPadManager.AllowAdditionalFilters && _lastAdditionalFilters != null && _lastAdditionalFilters.Length > 0)
			{
				string lastAdditionalFilters = ObjectPadManager.GetAdditionalFiltersString(_lastAdditionalFilters);
				if (!string.IsNullOrEmpty(lastAdditionalFilters))
				{
					builder.Append("  -  ");
					builder.Append(lastAdditionalFilters);
				}
			}
			
			// The page label uses at least 1 for both numbers and never shows fewer pages than the
			// current page: page 0 of 0 reads "1/1" and page 3 of 2 reads "3/3".
			this.labelGridHeader.Text = builder.ToString();
			// Pages
			this.labelPages.Text = this.ObjectPadManager == null ? "1/1" : Math.Max(ObjectPadManager.CurrentPage, 1).ToString() + "/" + Math.Max(ObjectPadManager.TotalPagesNumber, Math.Max(ObjectPadManager.CurrentPage, 1)).ToString();
		}

		/// <summary>
		/// Update objects actions (buttons, menuItems, keypress!)
		/// </summary>
		/// <param name="filterIsOn">Define if filter button has to be active</param>
		private void UpdateObjectPadActions(bool filterIsOn)
		{
			// Recomputes the enabled state of every toolbar button and context item from the
			// manager flags, the current focus and the filterIsOn argument.
			bool enabled;

			// Filter - AdditionalFilters
            enabled = (ObjectPadManager != null && _existAdditionalFiltersControl && oneToOneRelationFilter.SelectedObject == null);
			this.buttonUpdateAdditionalFilters.Enabled = enabled;
			this.contextMenuItemUpdateAdditionalFilters.Enabled = enabled;
			
			// Filter - Apply
			enabled = (ObjectPadManager != null && filterIsOn);
			this.buttonApplyFilter.Enabled = enabled;
			this.contextMenuItemApplyFilter.Enabled = enabled;
			// While a filter is pending the form's key preview and default button are turned off
			// so Enter reaches ControlKeyDown and applies the filter; otherwise the saved settings
			// come back.
			if (this.ParentForm != null && enabled)
			{
				this.ParentForm.KeyPreview = false;
				this.ParentForm.AcceptButton = null;
			}
			else if (this.ParentForm != null)
			{
				this.ParentForm.KeyPreview = this._parentFormKeyPreview;
				this.ParentForm.AcceptButton = this._parentFormAcceptButton;
			}
			
			// Filter - activeFilter has changed, end the update
			if (!enabled && _activeFilterNeedUpdate)
			{
				this.gridView.ActiveFilter.EndUpdate();
				_activeFilterNeedUpdate = false;
			}

			// Filter - Reset
			enabled = this.ObjectPadManager != null;
			this.buttonResetFilter.Enabled = enabled;
			this.contextMenuItemResetFilter.Enabled = enabled;
			
			// Preview | Print - grid
			enabled = (ObjectPadManager != null && ObjectPadManager.AllowGridReport);
			this.menuItemPreviewGrid.Enabled = enabled;
			this.menuItemPrintGrid.Enabled = enabled;
			this.contextMenuItemPrintGrid.Enabled = enabled;
			
            // Preview | Print - report
            enabled = (ObjectPadManager != null && ObjectPadManager.AllowReportSheet);
			this.menuItemPreviewReportSheet.Enabled = enabled;
            this.menuItemPrintReportSheet.Enabled = enabled;
			
			// Preview | Print - buttons
			this.buttonPreview.Enabled = false;
			// Each split button is enabled if any of its items is, and its tooltip names the
			// checked item. Added report items are never disabled here, so they keep it enabled.
			foreach (ToolStripMenuItem menuItem in this.buttonPreview.DropDownItems)
			{
				this.buttonPreview.Enabled |= menuItem.Enabled;
				if (menuItem.Checked)
					this.buttonPreview.ToolTipText = Localization.GetText(Properties.Resources.ControlObjectPad_Preview, "ObjectPadControl_Preview") + " " + menuItem.Text;
			}
			this.buttonPrint.Enabled = false;
			foreach (ToolStripMenuItem menuItem in this.buttonPrint.DropDownItems)
			{
				this.buttonPrint.Enabled |= menuItem.Enabled;
				if (menuItem.Checked)
					this.buttonPrint.ToolTipText = Localization.GetText(Properties.Resources.ControlObjectPad_Print, "ObjectPadControl_Print") + " " + menuItem.Text;
			}

			// Add
			enabled = ObjectPadManager != null;
			// AddEnabled is read only when type items exist, and the setter leaves items only for
			// a non-null manager.
			bool handleTypes = this.buttonAddSplit.DropDownItems.Count > 0 && this.ObjectPadManager.AddEnabled;
			this.buttonAddSplit.Enabled = this.buttonAdd.Enabled = enabled && handleTypes;
			this.contextMenuItemAdd.Enabled = enabled && handleTypes;
			// Delete - Duplicate - Open
			enabled = (ObjectPadManager != null && this.gridView.FocusedRowHandle >= 0);
			bool deleteObject = ObjectPadManager != null && this.ObjectPadManager.DeleteEnabled;
			this.buttonDelete.Enabled = enabled && deleteObject;
			this.contextMenuItemDelete.Enabled = enabled && deleteObject;
			bool copyObject = ObjectPadManager != null && this.ObjectPadManager.DuplicateEnabled;
			this.buttonDuplicate.Enabled = enabled && copyObject;
			this.contextMenuItemDuplicate.Enabled = enabled && copyObject;
			bool openObject = ObjectPadManager != null && this.ObjectPadManager.OpenEnabled;
			this.buttonOpen.Enabled = enabled && openObject;
			this.contextMenuItemOpen.Enabled = enabled && openObject;

			// Navigation
			enabled = ObjectPadManager != null && this.ObjectPadManager.AllowNavigation;
			// On page 1 of 5 First and Previous are off and Next and Last are on; on page 5 of 5
			// it is the reverse.
			this.buttonFirst.Enabled = enabled && this.ObjectPadManager.CurrentPage > 1;
			this.buttonPrevious.Enabled = this.buttonFirst.Enabled;
			this.buttonNext.Enabled = enabled && this.ObjectPadManager.CurrentPage < this.ObjectPadManager.TotalPagesNumber;
			this.buttonLast.Enabled = this.buttonNext.Enabled;
		}

		/// <summary>
		/// Update grid and/or report and/or advancedFilter view
		/// </summary>
		private void UpdateView()
		{
			// Grid only collapses both panels, the grid with advanced filter restores only the
			// filter panel, and the grid with report sheet restores only the report panel, each to
			// its last remembered size.
			if(this.menuItemViewGrid.Checked)
			{
				this.splitterGrid.SplitPosition = this.splitterGrid.MinSize;
				this.splitterAdvancedFilter.SplitPosition = this.splitterAdvancedFilter.MinSize;
			}
			else if(this.menuItemViewGridAdvancedFilter.Checked)
			{
				this.splitterGrid.SplitPosition = this.splitterGrid.MinSize;
				this.splitterAdvancedFilter.SplitPosition = this._advancedFilterSplitterLastPosition;
			}
			else if(this.menuItemViewGridReportSheet.Checked)
			{
				this.splitterGrid.SplitPosition = this._gridSplitterLastPosition;
				this.splitterAdvancedFilter.SplitPosition = this.splitterAdvancedFilter.MinSize;
			}
		}

		/// <summary>
		/// Update the browser
		/// </summary>
		private void UpdateBrowser()
		{
			// Skips when there is no valid id column, the report panel is collapsed or has no
			// height, or the focused id is the one already shown.
			if(!IsIdPropertyOK || this.splitterGrid.SplitPosition == this.splitterGrid.MinSize || this.panelBrowser.Height <= 0 || this._browsedId == this.ObjectPadManager.FocusedId)
				return;

			// Reinitialize
			_navigateCompleted = false;
			
			// Set wait cursor
			Guid guid = Guid.NewGuid();
			SetWaitCursor(guid);

			// Update _browsedId
			this._browsedId = this.ObjectPadManager.FocusedId;

			// Navigate
			if (this.ObjectPadManager.AllowReportSheet)
				reportViewer.ReportDocument = this.ObjectPadManager.GetReportSheet(this._browsedId);
			else if (reportViewer.ReportDocument != null)
				reportViewer.ReportDocument = null;
            
			// Reset focus
			this.grid.Focus();

			// Reset cursor
			RestoreCursor(guid);

			// Reinitialize
			_navigateCompleted = true;
		}
		#endregion

		#region Tools bar buttons / Menu items / etc.
		/// <summary>
		/// Call by design. Do not use.
		/// </summary>
		[Obsolete("From V02.00.00: use MenuItem instead!")]
		private class MenuItemWithTag : MenuItem
		{
			private object tag;
			public MenuItemWithTag(string text, EventHandler onClick) : base(text, onClick) { }
			public object Tag
			{
				get { return tag; }
				set { tag = value; }
			}
		}
		/// <summary>
		/// Creates additional report MenuItems from tableName
		/// </summary>
		private void InitializeAdditionalReports(List<OneToOneRelationStruct> pAdditionalReports)
		{
			// Cleaning
			ToolStripMenuItem[] tbcpItems = new ToolStripMenuItem[this.buttonPreview.DropDownItems.Count];
			// Every drop-down item other than the two fixed grid and report-sheet items is
			// removed, using an array copy because the collection changes during removal. Dispose
			// passes null so only this cleanup runs.
			this.buttonPreview.DropDownItems.CopyTo(tbcpItems, 0);
			foreach (ToolStripMenuItem tbcpItem in tbcpItems)
			{
				if (tbcpItem != this.menuItemPreviewReportSheet && tbcpItem != this.menuItemPreviewGrid)
				{
					this.buttonPreview.DropDownItems.Remove(tbcpItem);
					tbcpItem.Click -= new EventHandler(DropDownMenuPrintClick);
					tbcpItem.Dispose();
				}
			}
			tbcpItems = new ToolStripMenuItem[this.buttonPrint.DropDownItems.Count];
			this.buttonPrint.DropDownItems.CopyTo(tbcpItems, 0);
			foreach (ToolStripMenuItem tbcpItem in tbcpItems)
			{
				if (tbcpItem != this.menuItemPrintReportSheet && tbcpItem != this.menuItemPrintGrid)
				{
					this.buttonPrint.DropDownItems.Remove(tbcpItem);
					tbcpItem.Click -= new EventHandler(DropDownMenuPrintClick);
					tbcpItem.Dispose();
				}
			}

			if (pAdditionalReports != null && pAdditionalReports.Count > 0)
			{
				foreach (OneToOneRelationStruct oneToOneRelationStruct in pAdditionalReports)
				{
					// Each additional report adds one preview item and one print item, unchecked
					// so the current default stays, with the struct in Tag for
					// GetAdditionalReport.
					ToolStripMenuItem newPreviewItem = new ToolStripMenuItem(oneToOneRelationStruct.DisplayedName);
                    newPreviewItem.Checked = false;
					newPreviewItem.Tag = oneToOneRelationStruct;
					newPreviewItem.Click += new EventHandler(this.DropDownMenuPrintClick);
					this.buttonPreview.DropDownItems.Add(newPreviewItem);

					ToolStripMenuItem newPrintItem = new ToolStripMenuItem(oneToOneRelationStruct.DisplayedName);
                    newPrintItem.Checked = false;
					newPrintItem.Tag = oneToOneRelationStruct;
					newPrintItem.Click += new EventHandler(DropDownMenuPrintClick);
					this.buttonPrint.DropDownItems.Add(newPrintItem);
				}
			}
		}

		private void DropDownMenuViewClick(object sender, EventArgs e)
		{
			ToolStripMenuItem menuItem = sender as ToolStripMenuItem;
			if(menuItem != null)
			{
				// Checking the item makes it the view used by ViewButtonClick, and the panels are
				// resized straight away.
				CheckMenuItem(menuItem);
				this.buttonView.ToolTipText = Localization.GetText(Properties.Resources.ControlObjectPad_View, "ObjectPadControl_View") + " " + menuItem.Text;
				UpdateView();
			}
		}
		private void DropDownMenuTypeClick(object sender, EventArgs e)
		{
			ToolStripMenuItem menuItem = sender as ToolStripMenuItem;
			if (menuItem != null)
			{
				CheckMenuItem(menuItem);
				// Choosing a type makes it the default for the main Add button and also adds an
				// object of that type right away.
				this.contextMenuItemAdd.Text = this.buttonAddSplit.ToolTipText = Localization.GetText(Properties.Resources.ControlObjectPad_Add, "ObjectPadControl_Add") + " " + menuItem.Text;
				OnAdd();
			}
		}
		private void DropDownMenuPrintClick(object sender, EventArgs e)
		{
			ToolStripMenuItem menuItem = sender as ToolStripMenuItem;
			if (ObjectPadManager == null || menuItem == null)
				return;

			// Set wait cursor
			Cursor previousCursor = this.Cursor;
			if (this.ParentForm != null)
			{
				previousCursor = this.ParentForm.Cursor;
				this.ParentForm.Cursor = Cursors.WaitCursor;
			}
			else
				this.Cursor = Cursors.WaitCursor;

			// Determine the button that fires print or preview
			CheckMenuItem(menuItem);
			// Preview or print is decided by which drop-down holds the item, and the item becomes
			// that button's default.
			bool preview = buttonPreview.DropDownItems.Contains(menuItem);
			// Change text to tooltipText
			if (preview)
				this.buttonPreview.ToolTipText = Localization.GetText(Properties.Resources.ControlObjectPad_Preview, "ObjectPadControl_Preview") + " " + menuItem.Text;
			else
				this.buttonPrint.ToolTipText = Localization.GetText(Properties.Resources.ControlObjectPad_Print, "ObjectPadControl_Print") + " " + menuItem.Text;
			
			ReportDocument reportDocument = null;
			// The grid report, the focused object's report sheet, or the additional report in the
			// item's Tag is requested; when none comes back nothing opens or prints.
			if (menuItem == this.menuItemPrintGrid || menuItem == this.menuItemPreviewGrid)
				reportDocument = this.ObjectPadManager.GetGridReport();
			else if (menuItem == this.menuItemPrintReportSheet || menuItem == this.menuItemPreviewReportSheet)
				reportDocument = this.ObjectPadManager.GetReportSheet(this.ObjectPadManager.FocusedId);
			else if (menuItem.Tag is OneToOneRelationStruct)
				reportDocument = ObjectPadManager.GetAdditionalReport((OneToOneRelationStruct)menuItem.Tag);
			if (reportDocument != null)
			{
				if(preview)
				{
					ReportPreviewForm reportPreviewForm = new ReportPreviewForm(reportDocument);
					ManageReportPreviewForm(false, reportPreviewForm);
					reportPreviewForm.WindowState = FormWindowState.Maximized;
					// The preview is tracked so closing or Dispose releases it, maximised, and
					// titled with the type name and the report kind.
					if (ObjectPadManager != null)
					{
						reportPreviewForm.Icon = ObjectPadManager.MyTypeDisplay.Icon;
						if (sender == this.menuItemPreviewGrid)
							reportPreviewForm.Text = ObjectPadManager.MyTypeDisplay.PluralText + " - " + Localization.GetText(Properties.Resources.ControlObjectPad_Grid, "ObjectPadControl_Grid");
						else if (sender == this.menuItemPreviewReportSheet)
							reportPreviewForm.Text = ObjectPadManager.MyTypeDisplay.SingularText + " - " + Localization.GetText(Properties.Resources.ControlObjectPad_ReportSheet, "ObjectPadControl_ReportSheet");
						else
							reportPreviewForm.Text = ObjectPadManager.MyTypeDisplay.SingularText + " - " + menuItem.Text;
					}
                    OnRaiseFormOpening(new FormOpenEventArgs(reportPreviewForm));
					reportPreviewForm.Show();
				}
				else
				{
					// Print without dialog
					reportDocument.PrintToPrinter(1, false, 0, 0);
				}
			}

			// Reset cursor
			if (this.ParentForm != null)
				this.ParentForm.Cursor = previousCursor;
			else
				this.Cursor = previousCursor;
		}
		private void CheckMenuItem(ToolStripMenuItem menuItem)
		{
			// Only the clicked item stays checked
			foreach (ToolStripMenuItem subMenuItem in (menuItem.OwnerItem as ToolStripDropDownItem).DropDownItems)
				subMenuItem.Checked = (subMenuItem == menuItem);
		}
		#endregion

		#region Grid splitter events
		private void splitterAdvancedFilter_SplitterMoved(object sender, SplitterEventArgs e)
		{
			// A collapse to MinSize is not remembered, so switching views later restores the last
			// real size.
			if(this.splitterAdvancedFilter.SplitPosition != this.splitterAdvancedFilter.MinSize)
			{
				this._advancedFilterSplitterLastPosition = this.splitterAdvancedFilter.SplitPosition;
			}
		}
		private void splitterGrid_SplitterMoved(object sender, SplitterEventArgs e)
		{
			// Opening the report panel by dragging loads the focused object's report at once.
			UpdateBrowser();
			if(splitterGrid.SplitPosition != splitterGrid.MinSize)
			{
				_gridSplitterLastPosition = splitterGrid.SplitPosition;
			}
		}
		#endregion

		#region ToolBar events
		private void ViewButtonClick(object sender, System.EventArgs e)
		{
			UpdateView();
		}
		private void OpenClick(object sender, System.EventArgs e)
		{
			OnOpen();
		}

		private void AddClick(object sender, System.EventArgs e)
		{
			OnAdd();
		}
		private void DuplicateClick(object sender, System.EventArgs e)
		{
			OnDuplicate();
		}

		private void DeleteClick(object sender, System.EventArgs e)
		{
			OnDelete();
		}
		private void CreateFilterClick(object sender, EventArgs e)
		{
			OnUpdateAdditionalFilters();
		}

		private void ApplyFilterClick(object sender, EventArgs e)
		{
			OnApplyFilter();
		}
		private void ResetFilterClick(object sender, EventArgs e)
		{
			OnResetFilter();
		}

		private void PreviewPrintButtonClick(object sender, System.EventArgs e)
		{
			// The main part of Preview or Print runs the checked item; with none checked it does
			// nothing.
			foreach (ToolStripMenuItem menuItem in (sender as ToolStripDropDownItem).DropDownItems)
			{
				if (menuItem.Checked)
				{
					DropDownMenuPrintClick(menuItem, EventArgs.Empty);
					break;
				}
			}
		}
		#endregion

		#region ContextMenu events
		private void contextMenuItemOpen_Click(object sender, System.EventArgs e)
		{
			OnOpen();
		}
		private void contextMenuItemAdd_Click(object sender, System.EventArgs e)
		{
			OnAdd();
		}
		private void contextMenuItemDuplicate_Click(object sender, System.EventArgs e)
		{
			OnDuplicate();
		}
		private void contextMenuItemDelete_Click(object sender, System.EventArgs e)
		{
			OnDelete();
		}
		private void contextMenuItemCreateFilter_Click(object sender, EventArgs e)
		{
			OnUpdateAdditionalFilters();
		}
		private void contextMenuItemApplyFilter_Click(object sender, EventArgs e)
		{
			OnApplyFilter();
		}
		private void contextMenuItemResetFilter_Click(object sender, EventArgs e)
		{
			OnResetFilter();
		}
		private void contextMenuItemPrintGrid_Click(object sender, EventArgs e)
		{
			// Always prints the grid, and through CheckMenuItem makes grid printing the Print
			// button's default.
			DropDownMenuPrintClick(this.menuItemPrintGrid, EventArgs.Empty);
		}
		#endregion

		#region Filtering
		// advancedFilter events
		private void oneToOneRelationFilter_SelectedObjectChanged (object sender, EventArgs e)
		{
			// Update mode
			if (panelAdvancedFilter.Visible && oneToOneRelationFilter.SelectedObject != null)
				gridView.OptionsView.ShowAutoFilterRow = false;
			else
				gridView.OptionsView.ShowAutoFilterRow = true;
			
			// Disable apply filter event if selected value did not change
			if (_lastUsedAdvancedFilter != oneToOneRelationFilter.SelectedObject)
			{
				// Above, the filter row is hidden while a selected advanced filter is visible,
				// because OnApplyFilter then ignores column filters. Only a real change of
				// selection enables Apply and refreshes the header.
				_lastUsedAdvancedFilter = oneToOneRelationFilter.SelectedObject;
				UpdateObjectPadActions(true);
				UpdateGridHeaderFooter();
			}
		}
		
		private void oneToOneRelationFilter_BrowseButtonClicked(object sender, EventArgs e)
		{
			if (this.ObjectPadManager.AdvancedFilterPadManager != null)
			{
				// Set wait cursor
				Guid guid = Guid.NewGuid();
				SetWaitCursor(guid);

				// Create the dialog
				IObjectPadManager iOpm = ObjectPadManager.AdvancedFilterPadManager;
				DialogResult dialogResult;
				// Lets the user pick an advanced filter from a full pad over the filter manager;
				// the list is reloaded afterwards, and on OK the pad's focused object becomes the
				// selection.
				using (ObjectPadForm objectPadDialog = new ObjectPadForm(iOpm))
				{
					// Show dialog
					objectPadDialog.CreateControl();

					// Find parent form
					Form fm = this.FindForm();
					if (fm != null)
						objectPadDialog.Owner = fm;

					RestoreCursor(guid);
					dialogResult = objectPadDialog.ShowDialog(fm);
					SetWaitCursor(guid);
					Application.DoEvents();
				}
				ObjectPadManager_AdvancedFiltersChanged(this.ObjectPadManager, EventArgs.Empty);
				if (dialogResult == DialogResult.OK)
					oneToOneRelationFilter.SelectedObject = iOpm.FocusedObject;

				// Reset cursor
				RestoreCursor(guid);
			}
		}
		#endregion

		#region Preview form events
		private void FormReportPreview_Closed(object sender, EventArgs e)
		{
			if (sender is ReportPreviewForm)
			{
				ReportPreviewForm reportPreviewForm = (ReportPreviewForm)sender;
				// A preview closed by the user is released through the same path as in Dispose.
				ManageReportPreviewForm(true, reportPreviewForm);
			}
		}
		#endregion

		#region Support: clean, search or set cursor
		private int FindRow(object id)
		{
			if(id == null || !this.IsIdPropertyOK)
				return -1;
			// The id column is set as primary key on every call because Rows.Find needs one. The
			// found DataRow is then looked for among the grid rows, so the result is its position
			// as the grid shows it, or -1 when it is not shown.
			this.ObjectPadManager.ObjectTable.PrimaryKey = new DataColumn[] {this.ObjectPadManager.ObjectTable.Columns[this.ObjectPadManager.ObjectIdProperty]};
			DataRow dataRow = this.ObjectPadManager.ObjectTable.Rows.Find(id);
			if(dataRow == null)
				return -1;
			for(int i=0; i < gridView.RowCount; i++)
			{
				if(dataRow.Equals(this.gridView.GetDataRow(i)))
				{
					return i;
				}
			}
			return -1;
		}

		private void SetWaitCursor(Guid guid)
		{
			// Stores the cursor in use before switching to the wait cursor. A second call with the
			// same key after a restore stores the restored cursor again, so the final restore
			// still returns to it.
			this._cursorsToRestore[guid] = Cursors.Default;
			if (this.ParentForm != null)
			{
				this._cursorsToRestore[guid] = this.ParentForm.Cursor;
				UpdateParentFormCursorToWaitCursor();
			}
			else
			{
				this._cursorsToRestore[guid] = this.Cursor;
				UpdateCursorToWaitCursor();
			}
		}
		private void UpdateParentFormCursorToWaitCursor()
		{
			if (this.ParentForm == null)
				return;
			try
			{
				// Cursor changes are marshalled to the parent form's thread, and any exception is
				// ignored.
				if (this.ParentForm.InvokeRequired)
				{
					// Update parent form cursor on its own thread
					this.ParentForm.Invoke(new MethodInvoker(UpdateParentFormCursorToWaitCursor));
					return;
				}
				this.ParentForm.Cursor = Cursors.WaitCursor;
			}
			catch
			{
			}
		}
		private void UpdateCursorToWaitCursor()
		{
			try
			{
				if (this.InvokeRequired)
				{
					// Update cursor on its own thread
					this.Invoke(new MethodInvoker(UpdateCursorToWaitCursor));
					return;
				}
				this.Cursor = Cursors.WaitCursor;
			}
			catch
			{
			}
		}

		private void RestoreCursor(Guid guid)
		{
			// A key never stored restores the default cursor; the chosen cursor goes into a field
			// because the marshalled MethodInvoker takes no arguments.
			_cursorToReset = Cursors.Default;
			if (this._cursorsToRestore.ContainsKey(guid))
				_cursorToReset = this._cursorsToRestore[guid];
			if (this.ParentForm != null)
			{
				this.RestoreParentFormCursor();
			}
			else
			{
				this.RestoreThisCursor();
			}
		}
		private void RestoreParentFormCursor()
		{
			if (this.ParentForm == null)
				return;
			try
			{
				if (this.ParentForm.InvokeRequired)
				{
					// Restore cursor on its own thread
					this.ParentForm.Invoke(new MethodInvoker(RestoreParentFormCursor));
					return;
				}
				this.ParentForm.Cursor = _cursorToReset;
			}
			catch
			{
			}
		}
		private void RestoreThisCursor()
		{
			try
			{
				if (this.InvokeRequired)
				{
					// Restore cursor on its own thread
					this.Invoke(new MethodInvoker(RestoreThisCursor));
					return;
				}
				this.Cursor = _cursorToReset;
			}
			catch
			{
			}
		}
		#endregion

		#region Next | Last | Previous | First page events
		private void labelPages_Resize(object sender, System.EventArgs e)
		{
			int margin = 4;
			// Centres the page label and places the buttons outward with 4-pixel gaps: in a
			// 200-pixel panel a 40-pixel label starts at 80, Next at 124 and Previous at 80 minus
			// its width minus 4.
			this.labelPages.Left = Math.Max(0, this.panelNavigation.Width / 2 - labelPages.Width / 2);
			this.buttonNext.Left = this.labelPages.Right + margin;
			this.buttonLast.Left = this.buttonNext.Right + margin;
			this.buttonPrevious.Left = this.labelPages.Left - this.buttonPrevious.Width - margin;
			this.buttonFirst.Left = this.buttonPrevious.Left - this.buttonFirst.Width - margin;
		}
		private enum GoToPageEnum { First, Previous, Next, Last };
		private void GoToPage(GoToPageEnum pageEnum)
		{
			if (this.ObjectPadManager == null)
				return;
			switch (pageEnum)
			{
				case GoToPageEnum.First:
					this.ObjectPadManager.GoToFirstPage();
					break;
				case GoToPageEnum.Previous:
					this.ObjectPadManager.GoToPreviousPage();
					break;
				case GoToPageEnum.Next:
					this.ObjectPadManager.GoToNextPage();
					break;
				case GoToPageEnum.Last:
					this.ObjectPadManager.GoToLastPage();
					break;
			}
			// A page change keeps Apply as it was, updates the paging buttons and header, and
			// scrolls to the last selected row.
			UpdateObjectPadActions(this.buttonApplyFilter.Enabled);
			this.UpdateGridHeaderFooter();
			this.SetLastSelectedRowToVisible();
		}

		private void buttonLast_Click(object sender, System.EventArgs e)
		{
			GoToPage(GoToPageEnum.Last);
		}
		private void buttonNext_Click(object sender, System.EventArgs e)
		{
			GoToPage(GoToPageEnum.Next);
		}
		private void buttonPrevious_Click(object sender, System.EventArgs e)
		{
			GoToPage(GoToPageEnum.Previous);
		}
		private void buttonFirst_Click(object sender, System.EventArgs e)
		{
			GoToPage(GoToPageEnum.First);
		}
		#endregion

		#region grid | gridView Events
		private void gridView_FocusedRowChanged(object sender, FocusedRowChangedEventArgs e)
		{
			// While UpdateBrowser loads a report, focus is held on the manager's focused row;
			// otherwise a user focus change is sent to the manager unless a refresh is running.
			if(!_navigateCompleted)
			{
				int row = this.FindRow(this.ObjectPadManager.FocusedId);
				if(row != -1 && this.gridView.FocusedRowHandle != row)
				{
					this.gridView.FocusedRowHandle = row;
				}
			}
			else if(!_dataIsRefreshing)
			{
				UpdateFocusedId();
			}
			// Focus on a negative handle, such as the filter row, clears the selection so no data
			// rows remain selected.
			if(this.gridView.FocusedRowHandle < 0) 
				this.gridView.ClearSelection();
		}

		private void UpdateFocusedId()
		{
			object focusedId = null;
            if (IsIdPropertyOK && this.gridView.FocusedRowHandle != GridControl.InvalidRowHandle)
				focusedId = this.gridView.GetRowCellValue(this.gridView.FocusedRowHandle, this.ObjectPadManager.ObjectIdProperty);
			if(this.ObjectPadManager != null)
			{
				// The handler is unhooked around the assignment so the manager's change event does
				// not run back into the grid.
				this.ObjectPadManager.FocusedIdChanged -= new EventHandler(ObjectPadManager_FocusedIdChanged);
				this.ObjectPadManager.FocusedId = focusedId;
				this.ObjectPadManager.FocusedIdChanged += new EventHandler(ObjectPadManager_FocusedIdChanged);
			}

			// Update objectpad actions and grid title
			UpdateObjectPadActions(this.buttonApplyFilter.Enabled);
			UpdateBrowser();
			UpdateGridHeaderFooter();
		}

		private void gridView_DataSourceChanged(object sender, EventArgs e)
		{
			UpdateObjectPadActions(true);
		}

		private void gridView_DoubleClick(object sender, EventArgs e)
		{
            // Only double-clicks on data rows open; headers and the filter row have negative
            // handles.
            if (gridView.CalcHitInfo(grid.PointToClient(Control.MousePosition)).RowHandle >= 0)
                OnOpen();
		}
		private void gridView_SelectionChanged(object sender, DevExpress.Data.SelectionChangedEventArgs e)
		{
			// Selection changes made while mirroring the manager are not sent back.
			if(!_dataIsRefreshing)
			{
				UpdateSelectedIds();
			}
		}
		private void UpdateSelectedIds()
		{
			object[] selectedIds = null;
			// With no selection the manager gets null rather than an empty array; the handler is
			// unhooked during the assignment for the same reason as with focus.
			if(IsIdPropertyOK && this.gridView.SelectedRowsCount > 0)
			{
				selectedIds = new object[this.gridView.SelectedRowsCount];
				int i = 0;
				foreach(int arraylistElement in this.gridView.GetSelectedRows())
				{
					selectedIds[i++] = this.gridView.GetRowCellValue(arraylistElement, this.ObjectPadManager.ObjectIdProperty);
				}
			}

			if(this.ObjectPadManager != null)
			{
				this.ObjectPadManager.SelectedIdsChanged -= new EventHandler(ObjectPadManager_SelectedIdsChanged);
				this.ObjectPadManager.SelectedIds = selectedIds;
				this.ObjectPadManager.SelectedIdsChanged += new EventHandler(ObjectPadManager_SelectedIdsChanged);
			}
			UpdateGridHeaderFooter();
			UpdateObjectPadActions(this.buttonApplyFilter.Enabled);
		}
		private void gridView_CustomDrawCell(object sender, DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs e)
		{
			if(!IsIdPropertyOK)
				return;
			// Rows whose id is in the bold list are drawn in bold, and filter-row cells take their
			// editor's back colour; nothing is customised when the id column is not valid.
			if(e.RowHandle >= 0 && _boldIds.Contains(this.gridView.GetRowCellValue(e.RowHandle, this.ObjectPadManager.ObjectIdProperty)))
				e.Appearance.Font = e.Cache.GetFont(e.Appearance.Font, FontStyle.Bold);
            if (e.RowHandle == GridControl.AutoFilterRowHandle)
                e.Appearance.BackColor = e.Column.RealColumnEdit.Appearance.BackColor;
		}
		private void gridView_ShowGridMenu(object sender, GridMenuEventArgs e)
		{
			// The context menu is offered only on the footer or a data row, not on headers or the
			// filter row.
			if (GridHitTest.Footer == e.HitInfo.HitTest || (e.HitInfo.InRow && e.HitInfo.RowHandle >= 0))
				grid.ContextMenu = contextMenuGrid;
			else
				grid.ContextMenu = null;
		}
		private void gridView_Click(object sender, EventArgs e)
		{
			if(this.ObjectPadManager == null || this.gridView.IsSizingState)
				return;
			GridHitInfo hitInfo = this.gridView.CalcHitInfo(this.grid.PointToClient(Control.MousePosition));
			if(hitInfo.HitTest == GridHitTest.Column)
			{
				// A header click cycles its column from none to ascending to descending and back
				// to none. Without multi-sort a new column clears every other sort; with it, Name
				// ascending becomes Name descending and then unsorted while other columns keep
				// their sort.
				if(hitInfo.Column.Tag is ColumnDisplay && !((ColumnDisplay)hitInfo.Column.Tag).AllowSort)
					return;
				if(_ascendingSortedColumns.Contains(hitInfo.Column))
				{
					if(!this.ObjectPadManager.AllowMultiSort)
					{
						_ascendingSortedColumns.Clear();
						_descendingSortedColumns.Clear();
					}
					else
						_ascendingSortedColumns.Remove(hitInfo.Column);
					_descendingSortedColumns.Add(hitInfo.Column);
				}
				else if(_descendingSortedColumns.Contains(hitInfo.Column))
				{
					_descendingSortedColumns.Remove(hitInfo.Column);
				}
				else
				{
					if(!this.ObjectPadManager.AllowMultiSort)
					{
						_ascendingSortedColumns.Clear();
						_descendingSortedColumns.Clear();
					}
					_ascendingSortedColumns.Add(hitInfo.Column);
				}
				UpdateSort();
			}
		}
		private void gridView_DragObjectDrop(object sender, DragObjectDropEventArgs e)
		{
			// Dragging a column changes its visible index, which sets sort priority, so the sort
			// is sent again.
			if(!e.Canceled && e.DragObject is GridColumn)
				UpdateSort();
		}

		private void gridView_CustomDrawColumnHeader(object sender, ColumnHeaderCustomDrawEventArgs e)
		{
			if (e.Column == null)
				return;
			// The header is drawn here. Columns that cannot be sorted are drawn plain. Otherwise
			// the sort-shape element is found, or added once, and hidden by emptying its bounds
			// during default painting; sorted columns get a narrower caption, and the image-list
			// picture (0 ascending, 1 descending) is drawn 5 pixels from the right of the
			// element's saved bounds, centred vertically.
			e.Handled = true;
			if (e.Column.Tag is ColumnDisplay && !((ColumnDisplay)e.Column.Tag).AllowSort)
			{
				e.Info.State = ObjectState.Normal;
				e.Painter.DrawObject(e.Info);
				return;
			}
			DrawElementInfo indexer = null;
			foreach (DrawElementInfo elementInfo in e.Info.InnerElements)
			{
				if (elementInfo.ElementPainter is SortedShapeObjectPainter)
				{
					indexer = elementInfo;
					break;
				}
			}
			if(indexer == null)
			{
				SortedShapeObjectPainter sortShapeObjectDrawerPaintStyle0 = new SortedShapeObjectPainter();
				SortedShapeObjectInfoArgs sortShapeObjectDrawerArgsPaintStyle0 = new SortedShapeObjectInfoArgs();
				sortShapeObjectDrawerArgsPaintStyle0.Ascending = _ascendingSortedColumns.Contains(e.Column);
				sortShapeObjectDrawerArgsPaintStyle0.Cache = e.Cache;
				sortShapeObjectDrawerArgsPaintStyle0.Graphics = e.Graphics;
				sortShapeObjectDrawerArgsPaintStyle0.Bounds = e.Bounds;
				sortShapeObjectDrawerPaintStyle0.DrawObject(sortShapeObjectDrawerArgsPaintStyle0);
				indexer = e.Info.InnerElements.Add(sortShapeObjectDrawerPaintStyle0, sortShapeObjectDrawerArgsPaintStyle0);
			}
			Rectangle savedBounds = indexer.ElementInfo.Bounds;
			indexer.ElementInfo.Bounds = Rectangle.Empty; // This empty bounds is save because the drawObject done below will affect him.
			if (_ascendingSortedColumns.Contains(e.Column) || _descendingSortedColumns.Contains(e.Column))
			{
				// Replace inner element close to the border
				int captionWidth = e.Bounds.X + e.Bounds.Width - e.Info.CaptionRect.X - imageListSortOrder.ImageSize.Width - 5;
				e.Info.CaptionRect = new Rectangle(e.Info.CaptionRect.X, e.Info.CaptionRect.Y, captionWidth, e.Info.CaptionRect.Height);
			}
			e.Painter.DrawObject(e.Info); // This is the drawObject that use the empty bound setted above.
			indexer.ElementInfo.Bounds = savedBounds;
			if (_ascendingSortedColumns.Contains(e.Column) || _descendingSortedColumns.Contains(e.Column)) // Draw image at the end
			{
				int index = (_descendingSortedColumns.Contains(e.Column) ? 1 : 0);
				e.Graphics.DrawImageUnscaled(imageListSortOrder.Images[index], savedBounds.X + savedBounds.Width - imageListSortOrder.ImageSize.Width - 5, savedBounds.Y + (savedBounds.Height - imageListSortOrder.ImageSize.Height) / 2);
			}
		}

		/// <summary>
		/// Set automatic filters
		/// </summary>
		private class MyGridView : GridView
		{
			/// <summary>
			/// Filter-row values per column. The two filter-applying overrides do nothing, so the
			/// view never filters rows itself and only shows what the manager's table holds.
			/// </summary>
			Dictionary<GridColumn, object> filterRowTable = new Dictionary<GridColumn, object>();
			public override void ApplyColumnsFilter()
			{
			}
			protected override void ApplyColumnFilter(GridColumn column, FilterItem listBoxItem)
			{
			}
			/// <summary>
			/// The filter row shows only values stored through AddFilterRowValue.
			/// </summary>
			protected override object GetFilterRowValue(GridColumn column)
			{
				if (column == null || !filterRowTable.ContainsKey(column))
					return null;
				return filterRowTable[column];
			}
            protected override RepositoryItem GetFilterRowRepositoryItem(GridColumn column, RepositoryItem current)
			{
				// The column's assigned filter editor is kept for the filter row; the default
				// editor is used only when none is assigned.
				if (current == null)
					return base.GetFilterRowRepositoryItem(column, current);
				return current;
			}

			public override void ClearColumnsFilter()
			{
				// The stored filter-row values are cleared together with the base filters.
				base.ClearColumnsFilter();
				filterRowTable.Clear();
			}
			public void AddFilterRowValue(GridColumn column, object filterValue)
			{
				if (column == null)
					return;
				filterRowTable[column] = filterValue;
			}
			public void UpdateLayout()
			{
				// Exposes the internal layout pass so the filter row redraws after a value is set
				// from code.
				this.DoInternalLayout();
			}
			public object GetFilterValue(GridColumn column)
			{
				return GetFilterRowValue(column);
			}
		}
		/// <summary>
		/// Filter values from rows when change
		/// </summary>
		private void FilterEditor_EditValueChanging(object sender, ChangingEventArgs e)
		{
			// Typing replaces any dialog value for the column, so OnApplyFilter uses the text;
			// empty text is stored as null, and Apply is enabled.
			UpdateObjectPadActions(true);
			_filterValues.Remove(gridView.FocusedColumn.FieldName);
			object value = e.NewValue;
			if (value is string && (string)value == string.Empty)
				value = null;
			gridView.AddFilterRowValue(gridView.FocusedColumn, value);
		}
		private void FilterEditor_Enter(object sender, EventArgs e)
		{
			gridView.UpdateLayout();
		}
		private void FilterEditor_QueryPopup(object sender, CancelEventArgs e)
		{
			// Opening the editor's dropdown shows the manager's filter dialog for the focused
			// column instead.
			this.ShowFilterDialog(gridView.FocusedColumn, sender as Control);
		}
		private void FilterEditor_ButtonClick(object sender, ButtonPressedEventArgs e)
		{
			// The Delete button clears a value picked in a dialog and refreshes the filter row; it
			// does nothing when the column has no dialog value.
			if (e.Button.Kind == ButtonPredefines.Delete)
			{
				if (_filterValues.ContainsKey(gridView.FocusedColumn.FieldName))
				{
					_filterValues.Remove(gridView.FocusedColumn.FieldName);
					gridView.AddFilterRowValue(gridView.FocusedColumn, null);
					gridView.UpdateLayout();
					UpdateObjectPadActions(true);
				}
			}
		}
		private void ShowFilterDialog(GridColumn gridColumn, Control editorControl)
		{
			if (gridColumn == null || editorControl == null)
				return;
			// reinitialize date popup
			this.ManageCurrentFilterDialog(null);

			if (this.ObjectPadManager != null)
				this.ManageCurrentFilterDialog(this.ObjectPadManager.GetFilterDialog(gridColumn.FieldName));
			if (this._currentFilterDialog == null)
				return;

			Screen screen = Screen.FromControl(grid);
			Point parentLocation = grid.PointToScreen(editorControl.Location);
			// The popup's right edge lines up with the editor's and it opens just below it, moved
			// right to the screen's working-area edge if needed. An editor at x 500 and 120 wide
			// with a 300-wide dialog puts it at 320.
			int popupLeftX = parentLocation.X + editorControl.Width - _currentFilterDialog.Width;
			if (popupLeftX < screen.WorkingArea.Left)
				popupLeftX = screen.WorkingArea.Left;

			_currentFilterDialog.Location = new Point(popupLeftX, parentLocation.Y + editorControl.Height);
			_currentFilterDialog.PopupOwner = this.ParentForm;
			_currentFilterDialog.ColumnName = gridView.FocusedColumn.FieldName;
			// A value picked earlier for this column is preselected.
			if (_filterValues.ContainsKey(_currentFilterDialog.ColumnName) && _filterValues[_currentFilterDialog.ColumnName] != null)
				_currentFilterDialog.SelectedObject = _filterValues[_currentFilterDialog.ColumnName];
			OnRaiseFormOpening(new FormOpenEventArgs(this._currentFilterDialog));
			this._currentFilterDialog.Show();
		}
		private void DialogFilter_VisibleChanged(object sender, System.EventArgs e)
		{
			FilterDialogBase sdp = sender as FilterDialogBase;
			if (sdp != null && !sdp.Visible)
			{
				sdp.VisibleChanged -= new System.EventHandler(DialogFilter_VisibleChanged);
				if (sdp.DialogResult == DialogResult.OK)
				{
					// On OK the filter row shows the selection, or the null placeholder, while
					// _filterValues stores the raw selection. Even a null entry makes
					// OnApplyFilter send that column with a null value.
					object value = sdp.SelectedObject != null ? sdp.SelectedObject : FilterDialogBase.NullObjectString;
					gridView.AddFilterRowValue(gridView.Columns[sdp.ColumnName], value);
					_filterValues[sdp.ColumnName] = sdp.SelectedObject;
					gridView.UpdateLayout();
					UpdateObjectPadActions(true);
				}
				// Focus goes back to the parent form once the popup hides, whatever the result.
				if (this.ParentForm != null)
					this.ParentForm.Activate();
			}
		}
		private void ObjectPadControl_Load(object sender, System.EventArgs e)
		{
			// Scrolls the last selected row into view when the control first loads.
			SetLastSelectedRowToVisible();
		}
		private void SetLastSelectedRowToVisible()
		{
			int[] selectedRows = this.gridView.GetSelectedRows();
			if (selectedRows != null && selectedRows.Length > 0)
				this.gridView.MakeRowVisible(selectedRows[selectedRows.Length - 1], true);
		}

		#endregion

		#region Keyboard handling
		private void ControlKeyDown(object sender, KeyEventArgs e)
		{
			// F5 or Enter applies the filter only while Apply is enabled; the handler is attached
			// to the control, grid, view, toolbar, filter editors and advanced filter selector.
			if (!e.Handled && e.KeyCode == Keys.F5 && this.buttonApplyFilter.Enabled)
			{
				OnApplyFilter();
				e.Handled = true;
			}
			else if (!e.Handled && e.KeyCode == Keys.Return && this.buttonApplyFilter.Enabled)
			{
				OnApplyFilter();
				e.Handled = true;
			}
		}
		#endregion

		#endregion
}
}

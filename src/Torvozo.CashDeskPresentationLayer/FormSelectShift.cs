/*
 * Lists closed shifts grouped by accounting date in a DevExpress grid and loads each day's shifts
 * from an ISelectShiftWindowManager only when that day's group is first expanded. The constructor
 * adds one placeholder row per date. GroupRowExpanding swaps placeholders for real rows through
 * RetrieveClosedShifts, which also caches each Shift in _dictionary by identifier. When the focus
 * moves, the focused row is mapped back to a Shift and pushed into Manager.SelectedShift. Manager
 * property changes come back through Manager_PropertyChanged and drive button texts, enabled
 * states, touch-screen handling and the OK/Cancel action flags. Action buttons dispatch on their
 * ActionId to the create, cancel and re-date operations; each reloads the days it touches and
 * refocuses the shift.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid.Handler;
using TorvoZo.Windows.Forms;
using Torvozo.Internationalization;
using System.Data;
using Torvozo.PresentationLayer;
using System.Collections.Generic;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>
    /// Every shift shown comes from the manager. The form keeps only the grid rows, the
    /// identifier-to-Shift cache and the expansion state.
    /// </summary>
    public class FormSelectShift : SecondaryWindowForm
    {
        /// <summary>
        /// Text ids in LocalizationEnum are looked up within this domain.
        /// </summary>
        private const int _cLocalizationDomain = 22;
        /// <summary>
        /// The enum value is cast to int and used as the text id inside _cLocalizationDomain, in
        /// the localization file named by MyLocalization.MdbFileName.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber) { return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber); }
        #region Messages
        /// <summary>
        /// Action ids and the placeholder prefix. The button ids are compared with ActionId in
        /// ButtonAction_Click.
        /// </summary>
        private const string _cDummyId = "DummyId";
        private const string _cGoBackToShiftSelection = "GoBackToShiftSelection";
        private const string _cUpdateAccountingDate = "UpdateAccountingDate";
        private const string _cCreateEmptyClosedShift = "CreateEmptyClosedShift";
        private const string _cCancelAdjustments = "CancelAdjustments";
        #endregion Messages
        /// <summary>
        /// Chains to the main constructor with a new SelectShiftWindowManager, so the form always
        /// starts with a manager attached.
        /// </summary>
        public FormSelectShift() : this(new SelectShiftWindowManager()) { }
        /// <summary>
        /// Guards the branch of GroupRowExpanding that loads every day at once, so that loop runs a
        /// single time per form.
        /// </summary>
        private bool _expandAllDoneAtLeastOnce;
        /// <summary>
        /// Set to the date of the group handled most recently in GroupRowExpanding.
        /// </summary>
        private DateTime _currentAccountingDate;
        /// <summary>
        /// Maps a shift identifier to the Shift object from the latest load of its day; entries are
        /// overwritten on reload and never removed.
        /// </summary>
        private Dictionary<string, Shift> _dictionary = new Dictionary<string, Shift>();
        private ISelectShiftWindowManager _manager;
        /// <summary>
        /// Local copy of the go-back flag; it starts true and is inverted on each click of the
        /// go-back button.
        /// </summary>
        private bool _goBackAfterAction = true;
        /// <summary>
        /// Handles of the group rows that are currently expanded; RetrieveClosedShifts expands them
        /// again after the grid data changes.
        /// </summary>
        private List<int> _expandedRows = new List<int>();


        /// <summary>
        /// Steps run in a fixed order: controls are created, the grid is bound, the manager is
        /// attached (which runs a full refresh on a still empty grid), the expand-all state is set,
        /// and the date placeholders are added last.
        /// </summary>
        public FormSelectShift(ISelectShiftWindowManager manager)
        {
            // Every control used below, including gridView, tableShift and the buttons, is created
            // here, so this call must come first.
            InitializeComponent();

            // Set Action Pad background image
            var anActionPadSize = actionPadGui.Size;
            actionPadGui.BackgroundImageScaling = TorvoZo.Resources.UniversalResourceAccessor.GetBitmap("TorvoZo.Windows.Forms", "ActionPadBackground.png");
            // The size is saved and restored around setting the background image, so it stays as
            // it was before.
            actionPadGui.Size = anActionPadSize;

            // Set up Grid
            grid.DataMember = tableShift.TableName;
            // Manager
            Manager = manager;
            // Expand All
            expandAllToolStripMenuItem.PerformClick();
            // The expand-all above runs before any row exists, so it only sets the toolbar state.
            // Resetting the flag lets the first real expand-all still load every day.
            _expandAllDoneAtLeastOnce = false;
            // Add first level
            if (Manager.AccountingDates != null)
            {
                // Suspends grid updates so the regrouping happens once, at EndDataUpdate, and not
                // once per added row.
                gridView.BeginDataUpdate();
                // Clears the table so it holds only the placeholders; the row values follow the
                // column order Id, Name, AccountingDate, Status.
                tableShift.Clear();
                // Each accounting date gets a single placeholder row. The grid groups by date, so
                // this gives a collapsed group that fires GroupRowExpanding, and that is where the
                // real shifts are loaded.
                foreach (var aDate in Manager.AccountingDates)
                    // Add dummy row as to trigger RetrieveClosedShifts
                    tableShift.Rows.Add(GetDummyIdForRows(), string.Empty, aDate, false);
                gridView.EndDataUpdate();
            }
        }
        /// <summary>
        /// Typed view of the manager; the setter also writes base.Manager, so the base form and
        /// this form always refer to the same object.
        /// </summary>
        public ISelectShiftWindowManager Manager
        {
            get { return _manager; }
            set
            {
                // Handlers are detached from the old manager before it is replaced, so events from
                // it stop reaching this form.
                if (Manager != null)
                {
                    Manager.PropertyChanged -= Manager_PropertyChanged;
                    Manager.SecondaryWindowRequired -= Manager_SecondaryWindowRequired;
                }
                _manager = value;
                // grid_DoubleClick reads the manager through the SecondaryWindowForm type, so the
                // base property has to get the same instance.
                base.Manager = _manager;
                if (Manager != null)
                {
                    Manager.PropertyChanged += Manager_PropertyChanged;
                    // Calling the handler right away brings the grid and buttons in line with the
                    // new manager without waiting for a change event.
                    Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
                    // Window requests from the manager are forwarded to HelperClass only from this
                    // point on.
                    Manager.SecondaryWindowRequired += Manager_SecondaryWindowRequired;
                }
            }
        }
        /// <summary>
        /// Replaces the designer images of the split button and its two menu items with 32 by 32
        /// bitmaps from the resource accessor.
        /// </summary>
        private void LoadIcons()
        {
            var aSize = new Size(32, 32);
            expandCollapseToolStripButton.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Expand", aSize.Width, aSize.Height);
            expandAllToolStripMenuItem.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.ExpandAll", aSize.Width, aSize.Height);
            collapseAllToolStripMenuItem.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.CollapseAll", aSize.Width, aSize.Height);
        }
        /// <summary>
        /// Only the two menu items get their texts here; the action button texts are set in
        /// Manager_PropertyChanged, based on AvailableControls.
        /// </summary>
        private void LoadMessages()
        {
            // ToolStrip
            expandAllToolStripMenuItem.Text = FindMessage(LocalizationEnum.ExpandAll);
            collapseAllToolStripMenuItem.Text = FindMessage(LocalizationEnum.CollapseAll);
        }
        /// <summary>
        /// Icons and texts are loaded only at run time; in the designer DesignMode is true and both
        /// steps are skipped.
        /// </summary>
        protected override void OnLoad(EventArgs args)
        {
            base.OnLoad(args);
            if (!DesignMode)
            {
                // The split button keeps its earlier image and tooltip until UpdateGridActions
                // copies them again from the menu item in its Tag.
                LoadIcons();
                LoadMessages();
            }
        }
        /// <summary>
        /// Runs on every change of visibility, when shown or hidden.
        /// </summary>
        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);
            // Refresh selected Shift
            gridView_FocusedRowChanged(gridView, new FocusedRowChangedEventArgs(gridView.FocusedRowHandle, gridView.FocusedRowHandle));
        }
        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // All later blocks read the manager, so nothing runs while the manager is detached.
            if (Manager == null)
                return;
            // Any other property name skips this block. AllProperties is sent when the manager is
            // attached, and it refreshes every part at once.
            if ((e.PropertyName == "SelectedShift") || (e.PropertyName == "AllProperties"))
                if (Manager.SelectedShift != null)
                {
                    // First select
                    gridView.ExpandGroupRow(gridView.GetParentRowHandle(gridView.LocateByValue(0, colDataColumnAccountingDate, Manager.SelectedShift.AccountingDate)));
                    // The group is expanded before the shift is looked up: the expansion fires
                    // GroupRowExpanding, which loads the day if it still holds only its
                    // placeholder, and only then can the shift's id be found.
                    gridView.FocusedRowHandle = gridView.LocateByValue(0, colDataColumnId, Manager.SelectedShift.Identifier);
                }
            // Update Go Back button if necessary
            if ((e.PropertyName == "GoBackAfterAction") || (e.PropertyName == "AllProperties"))
                buttonGoBackAfterAction.Pressed = Manager.GoBackAfterAction;
            // TouchScreen
            if ((e.PropertyName == "UseTouchScreenExtension") || (e.PropertyName == "AllProperties"))
                if (Manager.UseTouchScreenExtension)
                    // TouchScreenExtension handling
                {
                    // GridPad is handed over with the grid only; the toolstrip is added without
                    // it.
                    TouchScreenExtension.Add(grid, Torvozo.PresentationLayer.PresentationLayerHelper.GridPad);
                    TouchScreenExtension.Add(toolStripGrid);
                }
                else
                {
                    TouchScreenExtension.Remove(grid);
                    TouchScreenExtension.Remove(toolStripGrid);
                }
            // Available Controls on button area
            if ((e.PropertyName == "AvailableControls") || (e.PropertyName == "AllProperties"))
            {
                // For each of the four buttons, a missing flag blanks both ActionId and Text. An
                // empty ActionId matches no branch in ButtonAction_Click, so a click on it only
                // calls UpdateSelectedShiftAction.
                var availableControls = Manager.AvailableControls;
                // Go Back button 
                buttonGoBackAfterAction.ActionId = (availableControls & Controls4SelectShiftEnum.GoBackAfterAction) != 0 ? _cGoBackToShiftSelection : String.Empty;
                buttonGoBackAfterAction.Text = (availableControls & Controls4SelectShiftEnum.GoBackAfterAction) != 0 ? FindMessage(LocalizationEnum.GoBackToAfterAdjustment) : String.Empty;
                // Cancel Adjustment button
                buttonCancelAdjustments.ActionId = (availableControls & Controls4SelectShiftEnum.CancelAdjustments) != 0 ? _cCancelAdjustments : String.Empty;
                buttonCancelAdjustments.Text = (availableControls & Controls4SelectShiftEnum.CancelAdjustments) != 0 ? FindMessage(LocalizationEnum.CancelAdjustments) : String.Empty;
                // Update Accounting date button
                buttonUpdateAccountingDate.ActionId = (availableControls & Controls4SelectShiftEnum.UpdateAccountingDate) != 0 ? _cUpdateAccountingDate : String.Empty;
                buttonUpdateAccountingDate.Text = (availableControls & Controls4SelectShiftEnum.UpdateAccountingDate) != 0 ? FindMessage(LocalizationEnum.UpdateAccountingDate) : String.Empty;
                // Create Empty Closed Shift button
                buttonCreateEmptyClosedShift.ActionId = (availableControls & Controls4SelectShiftEnum.CreateEmptyClosedShift) != 0 ? _cCreateEmptyClosedShift : String.Empty;
                buttonCreateEmptyClosedShift.Text = (availableControls & Controls4SelectShiftEnum.CreateEmptyClosedShift) != 0 ? FindMessage(LocalizationEnum.CreateEmptyClosedShift) : String.Empty;
                // Special case of consulting
                if (
                    (!String.IsNullOrEmpty(buttonGoBackAfterAction.ActionId)) &&
                    (String.IsNullOrEmpty(buttonCancelAdjustments.ActionId)) &&
                    (String.IsNullOrEmpty(buttonUpdateAccountingDate.ActionId)) &&
                    (String.IsNullOrEmpty(buttonCreateEmptyClosedShift.ActionId)))
                    buttonGoBackAfterAction.Text = FindMessage(LocalizationEnum.GoBackAfterConsulting);

            }
            // Enabled Controls on button area
            if ((e.PropertyName == "EnabledControls") || (e.PropertyName == "AllProperties"))
            {
                // A button is enabled only when its bit is set in both masks; for example,
                // UpdateAccountingDate present in AvailableControls but absent from
                // EnabledControls leaves that button disabled.
                var availableControls = Manager.AvailableControls;
                var enabledControls = Manager.EnabledControls;
                // Go Back button 
                buttonGoBackAfterAction.Enabled = ((availableControls & Controls4SelectShiftEnum.GoBackAfterAction) != 0) && ((enabledControls & Controls4SelectShiftEnum.GoBackAfterAction) != 0);
                // Cancel Adjustment button
                buttonCancelAdjustments.Enabled = ((availableControls & Controls4SelectShiftEnum.CancelAdjustments) != 0) && ((enabledControls & Controls4SelectShiftEnum.CancelAdjustments) != 0);
                // Update Accounting Date button 
                buttonUpdateAccountingDate.Enabled = ((availableControls & Controls4SelectShiftEnum.UpdateAccountingDate) != 0) && ((enabledControls & Controls4SelectShiftEnum.UpdateAccountingDate) != 0);
                // Create Empty Closed Shift button
                buttonCreateEmptyClosedShift.Enabled = ((availableControls & Controls4SelectShiftEnum.CreateEmptyClosedShift) != 0) && ((enabledControls & Controls4SelectShiftEnum.CreateEmptyClosedShift) != 0);
            }
            // Enabled actions
            if ((e.PropertyName == "EnabledActions") || (e.PropertyName == "AllProperties"))
            {
                // OK and Cancel are set or cleared independently, and each assignment changes only
                // its own bit of AvailableActions.
                var validationButtons = Manager.EnabledValidationButtons;
                // The validation buttons are turned into OK and Cancel flags on AvailableActions.
                // A double click on a row checks the OK flag.
                if ((validationButtons & ValidationButtons4SelectShiftWindow.OK) != 0)
                    Manager.AvailableActions |= EnabledActionsEnum.OK;
                else
                    Manager.AvailableActions &= ~EnabledActionsEnum.OK;
                if ((validationButtons & ValidationButtons4SelectShiftWindow.Cancel) != 0)
                    Manager.AvailableActions |= EnabledActionsEnum.Cancel;
                else
                    Manager.AvailableActions &= ~EnabledActionsEnum.Cancel;
            }
        }
        /// <summary>
        /// Only ActionButton senders are handled; a button's role is chosen by its ActionId string
        /// and not by which control was clicked.
        /// </summary>
        private void ButtonAction_Click(object sender, EventArgs e)
        {
            if (sender is ActionButton)
            {
                var anActionButton = (ActionButton)sender;
                if (anActionButton.ActionId == _cGoBackToShiftSelection)
                {
                    // The flag is kept here and flipped, then pushed to the manager. The manager's
                    // own value is not read back.
                    _goBackAfterAction = !_goBackAfterAction;
                    Manager.GoBackAfterAction = _goBackAfterAction;
                }
                else if (anActionButton.ActionId == _cCancelAdjustments)
                    CancelAdjustments();
                else if (anActionButton.ActionId == _cUpdateAccountingDate)
                    UpdateAccountingDate();
                else if (anActionButton.ActionId == _cCreateEmptyClosedShift)
                    CreateEmptyClosedShift();
                // Update action
                Manager.UpdateSelectedShiftAction();
            }
        }
        /// <summary>
        /// Passes the request on with this form as the first argument.
        /// </summary>
        private void Manager_SecondaryWindowRequired(object sender, SecondaryWindowEventArgs e)
        {
            HelperClass.OnWindowRequired(this, e);
        }
        /// <summary>
        /// Reloads one day: the rows currently under its group, placeholder included, are collected
        /// first, the manager's shifts are added, and only then are the collected rows removed, so
        /// the collected list never contains the new rows.
        /// </summary>
        private void RetrieveClosedShifts(DateTime accountingDate)
        {
            gridView.BeginDataUpdate();
            grid.BeginUpdate();
            // The three update scopes are closed in reverse order at the end of the method.
            tableShift.BeginLoadData();
            // Close DataRows first
            var aRowList = new List<DataRow>();
            {
                // Locate any row of this accounting day, then step up to its group row; the handle
                // of that group row is what the child loop below walks.
                var aRowHandle = gridView.GetParentRowHandle(gridView.LocateByValue(0, colDataColumnAccountingDate, accountingDate));
                // The group handle comes from any row of that date, so the loop walks the rows
                // that were under the day before the reload.
                for (var i = 0; i < gridView.GetChildRowCount(aRowHandle); i++)
                    aRowList.Add(gridView.GetDataRow(gridView.GetChildRowHandle(aRowHandle, i)));
            }
            // Then get new rows to add to _tableShift
            {
                // A null result adds nothing, yet the old rows are still removed; a day that held
                // only its placeholder then has no rows left and its group disappears from the
                // grid.
                var aClosedShiftList = Manager.GetClosedShifts(accountingDate);
                if (aClosedShiftList != null)
                    foreach (var aShift in aClosedShiftList)
                    {
                        // A shift that is not adjustable gets a null status, so its check cell
                        // shows neither checked nor unchecked; for an adjustable shift the cell
                        // shows IsAdjusted.
                        tableShift.Rows.Add(aShift.Identifier, aShift.Name, aShift.AccountingDate, (aShift.IsAdjustable) ? (aShift.IsAdjusted) : (object)null);
                        // The indexer overwrites instead of adding, so reloading the same day
                        // replaces the stored Shift and does not throw on a duplicate identifier.
                        _dictionary[aShift.Identifier] = aShift;
                    }
            }
            // Close old Rows
            foreach (var aDataRow in aRowList)
                // This line has the side effect to update the view :(
                tableShift.Rows.Remove(aDataRow);
            tableShift.EndLoadData();
            grid.EndUpdate();
            // The loop below iterates a copy, since each expansion raises GroupRowExpanded, which
            // adds to _expandedRows while the loop runs.
            gridView.EndDataUpdate();
            // Expand all previously expand rows
            foreach (var aRowHandle in _expandedRows.ToArray())
                gridView.ExpandGroupRow(aRowHandle);
        }
        private void CreateEmptyClosedShift()
        {
            // The date comes from the focused data row or group row; when neither is focused,
            // today's date is used.
            var aDate = DateTime.Today;
            // A placeholder row is a data row too, so focusing it still supplies the date of its
            // group.
            if (gridView.IsDataRow(gridView.FocusedRowHandle))
                aDate = (DateTime)gridView.GetFocusedRowCellValue(colDataColumnAccountingDate);
            else if (gridView.IsGroupRow(gridView.FocusedRowHandle))
                aDate = (DateTime)gridView.GetGroupRowValue(gridView.FocusedRowHandle);
            // A null result means no shift was created; the grid and the selection stay as they
            // were.
            var aShift = Manager.CreateEmptyClosedShift(aDate);
            if (aShift != null)
            {
                // The day is reloaded before the shift is selected and focused, so its row and
                // dictionary entry exist when they are looked up.
                RetrieveClosedShifts(aDate);
                Manager.SelectedShift = aShift;
                // The group is located again after the reload, because its handle can change when
                // rows are added and removed.
                gridView.ExpandGroupRow(gridView.GetParentRowHandle(gridView.LocateByValue(0, colDataColumnAccountingDate, aDate)));
                var aFocusedRowHandle = gridView.LocateByValue(0, colDataColumnId, aShift.Identifier);
                // When the new shift already sits on the focused handle, setting the property
                // raises no event, so the handler is called directly to refresh the selection and
                // actions.
                if (gridView.FocusedRowHandle != aFocusedRowHandle)
                    gridView.FocusedRowHandle = aFocusedRowHandle;
                else
                    gridView_FocusedRowChanged(gridView, new FocusedRowChangedEventArgs(aFocusedRowHandle, aFocusedRowHandle));
            }
        }
        /// <summary>
        /// A null result from the manager leaves the grid untouched.
        /// </summary>
        private void CancelAdjustments()
        {
            var aShift = Manager.CancelAdjustments();
            if (aShift == null)
                return;
            // Only the focused row's status cell changes, because CancelAdjustments works on the
            // manager's selected shift, which is the focused row.
            gridView.GetDataRow(gridView.FocusedRowHandle)[dataColumnStatus] = aShift.IsAdjusted;
            // RefreshData repaints the check cell with the new status.
            gridView.RefreshData();
            // The focus handler takes the Shift from _dictionary, which holds the object of the
            // last load; the shift returned here is assigned afterwards, so it is the one that
            // stays selected.
            gridView_FocusedRowChanged(gridView, new FocusedRowChangedEventArgs(gridView.FocusedRowHandle, gridView.FocusedRowHandle));
            Manager.SelectedShift = aShift;
        }
        private void UpdateAccountingDate()
        {
            // The old date has to be captured before the manager moves the shift, because
            // SelectedShift.AccountingDate reads the new value afterwards.
            var aPreviousDate = Manager.SelectedShift.AccountingDate;
            // On false the manager has not moved the shift, and the grid is left as it is.
            if (!Manager.UpdateAccountingDate())
                return;
            var aNewDate = Manager.SelectedShift.AccountingDate;
            RetrieveClosedShifts(aNewDate);
            // Both days are reloaded: the shift must appear under its new date and vanish from the
            // old one. The new date is read from the manager only after a successful update.
            RetrieveClosedShifts(aPreviousDate);
            // Both day groups are opened after both reloads, so the moved shift and its old
            // neighbours are visible.
            gridView.ExpandGroupRow(gridView.GetParentRowHandle(gridView.LocateByValue(0, colDataColumnAccountingDate, aNewDate)));
            gridView.ExpandGroupRow(gridView.GetParentRowHandle(gridView.LocateByValue(0, colDataColumnAccountingDate, aPreviousDate)));
            // The focus is found by the shift's identifier, and setting it runs
            // gridView_FocusedRowChanged, which selects the shift from the refreshed dictionary.
            gridView.FocusedRowHandle = gridView.LocateByValue(0, colDataColumnId, Manager.SelectedShift.Identifier);
        }
        /// <summary>
        /// Produces ids such as "DummyId##" followed by a new Guid; the StartsWith(_cDummyId)
        /// checks tell them apart from real shift identifiers.
        /// </summary>
        private string GetDummyIdForRows()
        {
            // A new Guid per row keeps the placeholder ids distinct, since the id column does not
            // allow null and every day has its own placeholder. The prefix is what the StartsWith
            // checks look for.
            return String.Format("{0}##{1}", _cDummyId, Guid.NewGuid());
        }
        /// <summary>
        /// Returns true when no row is visible, because the loop then has nothing to test; with
        /// three groups and one of them collapsed, it returns false.
        /// </summary>
        private bool IsAllExpanded()
        {
            // RowCount covers the visible rows, group rows included, so the check only looks at
            // what is currently shown.
            for (var i = 0; i < gridView.RowCount; i++)
                if (gridView.IsGroupRow(gridView.GetVisibleRowHandle(i)) && !gridView.GetRowExpanded(gridView.GetVisibleRowHandle(i)))
                    return false;
            return true;
        }
        /// <summary>
        /// Keeps the split button in step with the grid: enabled only when rows are visible, and
        /// showing the image and text of the action its next click will perform.
        /// </summary>
        private void UpdateGridActions()
        {
            // Example: after Expand All, Tag is expandAll, IsAllExpanded is true, Tag becomes
            // collapseAll, and the button shows the Collapse All image and text, so its next click
            // collapses the grid.
            expandCollapseToolStripButton.Enabled = (gridView.RowCount > 0);
            // Tag holds the menu item that the split button's next click will perform. It is
            // recalculated only while it points to one of the two items.
            if (((expandCollapseToolStripButton.Tag == expandAllToolStripMenuItem) || (expandCollapseToolStripButton.Tag == collapseAllToolStripMenuItem)))
                if (IsAllExpanded())
                    expandCollapseToolStripButton.Tag = collapseAllToolStripMenuItem;
                else
                    expandCollapseToolStripButton.Tag = expandAllToolStripMenuItem;
            // The designer sets no Tag, so until the constructor's PerformClick sets one, the
            // image and tooltip stay as they are.
            if (expandCollapseToolStripButton.Tag is ToolStripMenuItem)
            {
                var anItem = (ToolStripMenuItem)expandCollapseToolStripButton.Tag;
                expandCollapseToolStripButton.Image = anItem.Image;
                expandCollapseToolStripButton.ToolTipText = anItem.Text;
            }
        }
        #region Grid Events
        /// <summary>
        /// Also called directly with equal old and new handles by OnVisibleChanged,
        /// CreateEmptyClosedShift and CancelAdjustments to force a refresh of the selection.
        /// </summary>
        private void gridView_FocusedRowChanged(object sender, FocusedRowChangedEventArgs e)
        {
            if (Manager != null)
            {
                // Selection is reset first, so a group row, a placeholder row or an id missing
                // from the dictionary all leave no shift selected.
                Manager.SelectedShift = null;
                // Only non-negative data row handles are looked up; any other handle keeps the
                // null selection set just above.
                if ((gridView.FocusedRowHandle >= 0) && (gridView.IsDataRow(gridView.FocusedRowHandle)))
                {
                    var anId = (string)gridView.GetFocusedRowCellValue(colDataColumnId);
                    if ((anId != null) && (!anId.StartsWith(_cDummyId)) && (_dictionary.ContainsKey(anId)))
                        Manager.SelectedShift = _dictionary[anId];
                }
                // Called even when no shift was found, so the manager can update its actions for
                // the null selection.
                Manager.UpdateSelectedShiftAction();
            }
            // Runs whether or not a manager is attached.
            UpdateGridActions();
        }
        private void gridView_GroupRowExpandedCollpased(object sender, RowEventArgs e)
        {
            // The same handler runs for expand and collapse; the row's current state tells which
            // one happened.
            if (gridView.GetRowExpanded(e.RowHandle))
                _expandedRows.Add(e.RowHandle);
            else
                _expandedRows.Remove(e.RowHandle);
            UpdateGridActions();
        }
        /// <summary>
        /// Handles both a single date group and the whole grid; for expand-all the row handle is
        /// InvalidRowHandle and the group value is not a DateTime.
        /// </summary>
        private void gridView_GroupRowExpanding(object sender, RowAllowEventArgs e)
        {
            // The cursor in use before is saved and put back at the end.
            var aCursor = Cursor;
            Cursor = Cursors.WaitCursor;
            // With GroupCount 1 on the accounting date column, the group value of a date group is
            // that day's DateTime.
            var aKey = gridView.GetGroupRowValue(e.RowHandle);
            if (aKey is DateTime)
            {
                var aDate = (DateTime)aKey;
                var aRowHandle4GroupId = gridView.LocateByValue(0, colDataColumnAccountingDate, aDate);
                // The first row found for the date decides the check: it is the placeholder until
                // RetrieveClosedShifts replaces it, and a real identifier after that.
                var aValue = gridView.GetRowCellValue(aRowHandle4GroupId, colDataColumnId);
                // A day whose first row still has a dummy id has not been loaded yet; its shifts
                // are fetched once, the first time the group opens, and later expansions skip the
                // call.
                if (((aValue)).ToString().StartsWith(_cDummyId))
                    RetrieveClosedShifts(aDate);
                _currentAccountingDate = aDate;
            }
            else if ((e.RowHandle == DevExpress.XtraGrid.GridControl.InvalidRowHandle) && (!_expandAllDoneAtLeastOnce))
            {
                // Looping through all Group
                for (var i = 0; i < gridView.RowCount; i++)
                    if (gridView.GetRowCellValue(i, colDataColumnAccountingDate) != null)
                    {
                        // The loop reads every row index up to RowCount, so a date met on several
                        // rows is tested again; after the first reload its id is no longer a
                        // placeholder and the call is skipped.
                        var aDate = (DateTime)gridView.GetRowCellValue(i, colDataColumnAccountingDate);
                        // Shift
                        var aRowHandle4GroupId = gridView.LocateByValue(0, colDataColumnAccountingDate, aDate);
                        if (gridView.GetRowCellValue(aRowHandle4GroupId, colDataColumnId).ToString().StartsWith(_cDummyId))
                            RetrieveClosedShifts(aDate);
                        _currentAccountingDate = aDate;
                    }
                // ExpandAll is only done once
                _expandAllDoneAtLeastOnce = true;
            }
            UpdateGridActions();
            // Puts back the cursor that was saved at the start of the method.
            Cursor = aCursor;
        }
        #endregion Grid Events
        #region ToolStrip events
        /// <summary>
        /// Sets Tag to this item and then lets UpdateGridActions choose the next action from the
        /// grid's real state.
        /// </summary>
        private void expandAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Expanding all groups is the case that the expand-all branch of GroupRowExpanding
            // handles.
            gridView.ExpandAllGroups();
            expandCollapseToolStripButton.Tag = expandAllToolStripMenuItem;
            UpdateGridActions();
        }
        private void collapseAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            gridView.CollapseAllGroups();
            expandCollapseToolStripButton.Tag = collapseAllToolStripMenuItem;
            UpdateGridActions();
        }
        /// <summary>
        /// The main part of the split button performs whichever menu item is stored in its Tag.
        /// </summary>
        private void expandCollapseToolStripButton_ButtonClick(object sender, EventArgs e)
        {
            if (expandCollapseToolStripButton.Tag is ToolStripMenuItem)
                ((ToolStripMenuItem)expandCollapseToolStripButton.Tag).PerformClick();
        }
        #endregion ToolStrip events

        /// <summary>
        /// The double click acts like OK, and only on a data row while the OK action is available.
        /// </summary>
        private void grid_DoubleClick(object sender, EventArgs e)
        {
            // SecondaryWindowForm so we can simulate click on OK button
            var aFormSecondaryWindow = (SecondaryWindowForm)FindForm();
            // When no form is found there is nothing to close.
            if (aFormSecondaryWindow == null)
                return;
            // only in case of a data row
            if (gridView.IsDataRow(gridView.FocusedRowHandle) && (aFormSecondaryWindow.Manager != null) && (((int)aFormSecondaryWindow.Manager.AvailableActions & (int)EnabledActionsEnum.OK) != 0))
            {
                // DialogResult is set before Close, so the caller reads OK as the result.
                aFormSecondaryWindow.DialogResult = DialogResult.OK;
                aFormSecondaryWindow.Close();
            }
        }
        /// <summary>
        /// The touch-screen extension is removed from the grid and toolstrip whether or not it was
        /// added.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                TouchScreenExtension.Remove(grid);
                TouchScreenExtension.Remove(toolStripGrid);
                if (components != null)
                    components.Dispose();
            }
            base.Dispose(disposing);
            // Manager is set to null after the base dispose, which detaches the handlers from the
            // manager.
            Manager = null;
        }

        #region Windows Form Designer generated code
        private System.ComponentModel.IContainer components;
        private System.Data.DataSet dataSet4Shift;
        /// <summary>
        /// Column order is Id, Name, AccountingDate, Status; every Rows.Add call in this class
        /// passes its values in that order.
        /// </summary>
        private System.Data.DataTable tableShift;
        /// <summary>
        /// Null is not allowed here, which is why each placeholder gets a generated id and not a
        /// null one.
        /// </summary>
        private System.Data.DataColumn dataColumnId;
        private System.Data.DataColumn dataColumnName;
        private System.Data.DataColumn dataColumnAccountingDate;
        /// <summary>
        /// A bool column that allows null; RetrieveClosedShifts stores null for shifts that are not
        /// adjustable.
        /// </summary>
        private System.Data.DataColumn dataColumnStatus;
        private System.Windows.Forms.Panel panelSelectShift;
        private TorvoZo.Windows.Forms.Grid grid;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView;
        private DevExpress.XtraGrid.Columns.GridColumn colDataColumnId;
        private DevExpress.XtraGrid.Columns.GridColumn colDataColumnName;
        private DevExpress.XtraGrid.Columns.GridColumn colDataColumnAccountingDate;
        private DevExpress.XtraGrid.Columns.GridColumn colDataColumnStatus;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEditStatus;
        private System.Windows.Forms.Panel panelGridButton;
        private System.Windows.Forms.ToolStrip toolStripGrid;
        private System.Windows.Forms.ToolStripSplitButton expandCollapseToolStripButton;
        private System.Windows.Forms.ToolStripMenuItem expandAllToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem collapseAllToolStripMenuItem;
        private TorvoZo.Windows.Forms.ScalingPanel actionPadGui;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel;
        /// <summary>
        /// The numbered action buttons start disabled and have no Click handler attached in
        /// InitializeComponent; they only fill the unused cells of the 5 by 3 pad.
        /// </summary>
        private TorvoZo.Windows.Forms.ActionButton actionButton7;
        private TorvoZo.Windows.Forms.ActionButton actionButton6;
        private TorvoZo.Windows.Forms.ActionButton actionButton5;
        private TorvoZo.Windows.Forms.ActionButton actionButton4;
        private TorvoZo.Windows.Forms.ActionButton actionButton3;
        private TorvoZo.Windows.Forms.ActionButton actionButton2;
        private TorvoZo.Windows.Forms.ActionButton actionButton1;
        private TorvoZo.Windows.Forms.ActionButton buttonCancelAdjustments;
        private TorvoZo.Windows.Forms.ActionButton buttonCreateEmptyClosedShift;
        private TorvoZo.Windows.Forms.ActionButton actionButton8;
        private TorvoZo.Windows.Forms.ActionButton actionButton11;
        private TorvoZo.Windows.Forms.ActionButton actionButton10;
        private TorvoZo.Windows.Forms.ActionButton actionButton9;
        private TorvoZo.Windows.Forms.ActionButton buttonGoBackAfterAction;
        private TorvoZo.Windows.Forms.ActionButton buttonUpdateAccountingDate;

        /// <summary>
        /// The grid is grouped on the accounting date and sorted newest date first, then by name;
        /// the four grid events and the button clicks are attached here.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSelectShift));
            this.dataSet4Shift = new System.Data.DataSet();
            this.tableShift = new System.Data.DataTable();
            this.dataColumnId = new System.Data.DataColumn();
            this.dataColumnName = new System.Data.DataColumn();
            this.dataColumnAccountingDate = new System.Data.DataColumn();
            this.dataColumnStatus = new System.Data.DataColumn();
            this.panelSelectShift = new System.Windows.Forms.Panel();
            this.grid = new TorvoZo.Windows.Forms.Grid();
            this.gridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.colDataColumnId = new DevExpress.XtraGrid.Columns.GridColumn();
            this.colDataColumnName = new DevExpress.XtraGrid.Columns.GridColumn();
            this.colDataColumnAccountingDate = new DevExpress.XtraGrid.Columns.GridColumn();
            this.colDataColumnStatus = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEditStatus = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.panelGridButton = new System.Windows.Forms.Panel();
            this.toolStripGrid = new System.Windows.Forms.ToolStrip();
            this.expandCollapseToolStripButton = new System.Windows.Forms.ToolStripSplitButton();
            this.expandAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.collapseAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.actionPadGui = new TorvoZo.Windows.Forms.ScalingPanel();
            this.tableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.actionButton7 = new TorvoZo.Windows.Forms.ActionButton();
            this.actionButton6 = new TorvoZo.Windows.Forms.ActionButton();
            this.actionButton5 = new TorvoZo.Windows.Forms.ActionButton();
            this.actionButton4 = new TorvoZo.Windows.Forms.ActionButton();
            this.actionButton3 = new TorvoZo.Windows.Forms.ActionButton();
            this.actionButton2 = new TorvoZo.Windows.Forms.ActionButton();
            this.actionButton1 = new TorvoZo.Windows.Forms.ActionButton();
            this.buttonCancelAdjustments = new TorvoZo.Windows.Forms.ActionButton();
            this.buttonCreateEmptyClosedShift = new TorvoZo.Windows.Forms.ActionButton();
            this.actionButton8 = new TorvoZo.Windows.Forms.ActionButton();
            this.actionButton11 = new TorvoZo.Windows.Forms.ActionButton();
            this.actionButton10 = new TorvoZo.Windows.Forms.ActionButton();
            this.actionButton9 = new TorvoZo.Windows.Forms.ActionButton();
            this.buttonGoBackAfterAction = new TorvoZo.Windows.Forms.ActionButton();
            this.buttonUpdateAccountingDate = new TorvoZo.Windows.Forms.ActionButton();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
            this.panelHeader.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.panelUserControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataSet4Shift)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tableShift)).BeginInit();
            this.panelSelectShift.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEditStatus)).BeginInit();
            this.panelGridButton.SuspendLayout();
            this.toolStripGrid.SuspendLayout();
            this.actionPadGui.SuspendLayout();
            this.tableLayoutPanel.SuspendLayout();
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
            this.panelUserControl.Controls.Add(this.actionPadGui);
            this.panelUserControl.Controls.Add(this.panelSelectShift);
            // 
            // dataSet4Shift
            // 
            this.dataSet4Shift.DataSetName = "NewDataSet";
            this.dataSet4Shift.Tables.AddRange(new System.Data.DataTable[] {
            this.tableShift});
            // 
            // tableShift
            // 
            this.tableShift.Columns.AddRange(new System.Data.DataColumn[] {
            this.dataColumnId,
            this.dataColumnName,
            this.dataColumnAccountingDate,
            this.dataColumnStatus});
            this.tableShift.TableName = "tableShift";
            // 
            // dataColumnId
            // 
            this.dataColumnId.AllowDBNull = false;
            this.dataColumnId.ColumnName = "dataColumnId";
            // 
            // dataColumnName
            // 
            this.dataColumnName.ColumnName = "dataColumnName";
            // 
            // dataColumnAccountingDate
            // 
            this.dataColumnAccountingDate.AllowDBNull = false;
            this.dataColumnAccountingDate.ColumnName = "dataColumnAccountingDate";
            this.dataColumnAccountingDate.DataType = typeof(System.DateTime);
            // 
            // dataColumnStatus
            // 
            this.dataColumnStatus.Caption = "dataColumnStatus";
            this.dataColumnStatus.ColumnName = "dataColumnStatus";
            this.dataColumnStatus.DataType = typeof(bool);
            // 
            // panelSelectShift
            // 
            this.panelSelectShift.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.panelSelectShift.Controls.Add(this.grid);
            this.panelSelectShift.Controls.Add(this.panelGridButton);
            this.panelSelectShift.Location = new System.Drawing.Point(3, 3);
            this.panelSelectShift.Name = "panelSelectShift";
            this.panelSelectShift.Size = new System.Drawing.Size(586, 110);
            this.panelSelectShift.TabIndex = 3;
            // 
            // grid
            // 
            this.grid.DataMember = "tableShift";
            this.grid.DataSource = this.dataSet4Shift;
            this.grid.DefaultImageAlignment = TorvoZo.Windows.Forms.Grid.ImageAlignment.Center;
            this.grid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grid.EmbeddedNavigator.Name = "";
            this.grid.Location = new System.Drawing.Point(0, 0);
            this.grid.MainView = this.gridView;
            this.grid.Name = "grid";
            this.grid.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemCheckEditStatus});
            this.grid.Size = new System.Drawing.Size(534, 110);
            this.grid.TabIndex = 0;
            this.grid.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView});
            this.grid.DoubleClick += new System.EventHandler(this.grid_DoubleClick);
            // 
            // gridView
            // 
            this.gridView.ActiveFilterEnabled = false;
            this.gridView.Appearance.ColumnFilterButton.BackColor = System.Drawing.Color.White;
            this.gridView.Appearance.ColumnFilterButton.Options.UseBackColor = true;
            this.gridView.Appearance.GroupRow.BackColor = System.Drawing.Color.White;
            this.gridView.Appearance.GroupRow.Options.UseBackColor = true;
            this.gridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.colDataColumnId,
            this.colDataColumnName,
            this.colDataColumnAccountingDate,
            this.colDataColumnStatus});
            this.gridView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus;
            this.gridView.GridControl = this.grid;
            this.gridView.GroupCount = 1;
            this.gridView.GroupFormat = "{1} {2}";
            this.gridView.Name = "gridView";
            this.gridView.OptionsBehavior.AllowPartialRedrawOnScrolling = false;
            this.gridView.OptionsBehavior.AutoSelectAllInEditor = false;
            this.gridView.OptionsBehavior.AutoUpdateTotalSummary = false;
            this.gridView.OptionsBehavior.Editable = false;
            this.gridView.OptionsBehavior.ImmediateUpdateRowPosition = false;
            this.gridView.OptionsBehavior.KeepFocusedRowOnUpdate = false;
            this.gridView.OptionsBehavior.KeepGroupExpandedOnSorting = false;
            this.gridView.OptionsCustomization.AllowColumnMoving = false;
            this.gridView.OptionsCustomization.AllowColumnResizing = false;
            this.gridView.OptionsCustomization.AllowFilter = false;
            this.gridView.OptionsCustomization.AllowGroup = false;
            this.gridView.OptionsCustomization.AllowSort = false;
            this.gridView.OptionsDetail.AllowZoomDetail = false;
            this.gridView.OptionsDetail.EnableMasterViewMode = false;
            this.gridView.OptionsDetail.ShowDetailTabs = false;
            this.gridView.OptionsDetail.SmartDetailExpand = false;
            this.gridView.OptionsFilter.AllowColumnMRUFilterList = false;
            this.gridView.OptionsFilter.AllowMRUFilterList = false;
            this.gridView.OptionsHint.ShowCellHints = false;
            this.gridView.OptionsHint.ShowColumnHeaderHints = false;
            this.gridView.OptionsLayout.StoreDataSettings = false;
            this.gridView.OptionsLayout.StoreVisualOptions = false;
            this.gridView.OptionsMenu.EnableColumnMenu = false;
            this.gridView.OptionsMenu.EnableFooterMenu = false;
            this.gridView.OptionsMenu.EnableGroupPanelMenu = false;
            this.gridView.OptionsNavigation.UseTabKey = false;
            this.gridView.OptionsSelection.EnableAppearanceFocusedCell = false;
            this.gridView.OptionsSelection.EnableAppearanceHideSelection = false;
            this.gridView.OptionsSelection.UseIndicatorForSelection = false;
            this.gridView.OptionsView.ShowColumnHeaders = false;
            this.gridView.OptionsView.ShowDetailButtons = false;
            this.gridView.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never;
            this.gridView.OptionsView.ShowGroupPanel = false;
            this.gridView.OptionsView.ShowHorzLines = false;
            this.gridView.OptionsView.ShowIndicator = false;
            this.gridView.OptionsView.ShowPreviewLines = false;
            this.gridView.OptionsView.ShowVertLines = false;
            this.gridView.PaintStyleName = "WindowsXP";
            this.gridView.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[] {
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.colDataColumnAccountingDate, DevExpress.Data.ColumnSortOrder.Descending),
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.colDataColumnName, DevExpress.Data.ColumnSortOrder.Ascending)});
            this.gridView.GroupRowExpanded += new DevExpress.XtraGrid.Views.Base.RowEventHandler(this.gridView_GroupRowExpandedCollpased);
            this.gridView.GroupRowCollapsed += new DevExpress.XtraGrid.Views.Base.RowEventHandler(this.gridView_GroupRowExpandedCollpased);
            this.gridView.GroupRowExpanding += new DevExpress.XtraGrid.Views.Base.RowAllowEventHandler(this.gridView_GroupRowExpanding);
            this.gridView.FocusedRowChanged += new DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventHandler(this.gridView_FocusedRowChanged);
            // 
            // colDataColumnId
            // 
            this.colDataColumnId.Caption = "dataColumnId";
            this.colDataColumnId.FieldName = "dataColumnId";
            this.colDataColumnId.Name = "colDataColumnId";
            this.colDataColumnId.OptionsColumn.AllowEdit = false;
            this.colDataColumnId.OptionsColumn.AllowFocus = false;
            this.colDataColumnId.OptionsColumn.AllowIncrementalSearch = false;
            this.colDataColumnId.OptionsColumn.AllowMove = false;
            this.colDataColumnId.OptionsColumn.AllowSize = false;
            this.colDataColumnId.OptionsColumn.ReadOnly = true;
            this.colDataColumnId.OptionsColumn.ShowCaption = false;
            this.colDataColumnId.OptionsColumn.ShowInCustomizationForm = false;
            this.colDataColumnId.OptionsFilter.AllowAutoFilter = false;
            this.colDataColumnId.OptionsFilter.AllowFilter = false;
            this.colDataColumnId.OptionsFilter.ImmediateUpdateAutoFilter = false;
            this.colDataColumnId.Width = 97;
            // 
            // colDataColumnName
            // 
            this.colDataColumnName.AppearanceCell.Options.UseTextOptions = true;
            this.colDataColumnName.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near;
            this.colDataColumnName.Caption = "dataColumnName";
            this.colDataColumnName.FieldName = "dataColumnName";
            this.colDataColumnName.Name = "colDataColumnName";
            this.colDataColumnName.OptionsColumn.AllowEdit = false;
            this.colDataColumnName.OptionsColumn.AllowFocus = false;
            this.colDataColumnName.OptionsColumn.AllowIncrementalSearch = false;
            this.colDataColumnName.OptionsColumn.AllowMove = false;
            this.colDataColumnName.OptionsColumn.AllowSize = false;
            this.colDataColumnName.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.True;
            this.colDataColumnName.OptionsColumn.ReadOnly = true;
            this.colDataColumnName.OptionsColumn.ShowCaption = false;
            this.colDataColumnName.OptionsColumn.ShowInCustomizationForm = false;
            this.colDataColumnName.OptionsFilter.AllowAutoFilter = false;
            this.colDataColumnName.OptionsFilter.AllowFilter = false;
            this.colDataColumnName.OptionsFilter.ImmediateUpdateAutoFilter = false;
            this.colDataColumnName.Visible = true;
            this.colDataColumnName.VisibleIndex = 1;
            this.colDataColumnName.Width = 251;
            // 
            // colDataColumnAccountingDate
            // 
            this.colDataColumnAccountingDate.Caption = "dataColumnAccountingDate";
            this.colDataColumnAccountingDate.FieldName = "dataColumnAccountingDate";
            this.colDataColumnAccountingDate.Name = "colDataColumnAccountingDate";
            this.colDataColumnAccountingDate.OptionsColumn.AllowEdit = false;
            this.colDataColumnAccountingDate.OptionsColumn.AllowFocus = false;
            this.colDataColumnAccountingDate.OptionsColumn.AllowIncrementalSearch = false;
            this.colDataColumnAccountingDate.OptionsColumn.AllowMove = false;
            this.colDataColumnAccountingDate.OptionsColumn.AllowSize = false;
            this.colDataColumnAccountingDate.OptionsColumn.ReadOnly = true;
            this.colDataColumnAccountingDate.OptionsColumn.ShowCaption = false;
            this.colDataColumnAccountingDate.OptionsColumn.ShowInCustomizationForm = false;
            this.colDataColumnAccountingDate.OptionsFilter.AllowAutoFilter = false;
            this.colDataColumnAccountingDate.OptionsFilter.AllowFilter = false;
            this.colDataColumnAccountingDate.OptionsFilter.ImmediateUpdateAutoFilter = false;
            // 
            // colDataColumnStatus
            // 
            this.colDataColumnStatus.Caption = "dataColumnStatus";
            this.colDataColumnStatus.ColumnEdit = this.repositoryItemCheckEditStatus;
            this.colDataColumnStatus.FieldName = "dataColumnStatus";
            this.colDataColumnStatus.Name = "colDataColumnStatus";
            this.colDataColumnStatus.OptionsColumn.AllowEdit = false;
            this.colDataColumnStatus.OptionsColumn.AllowFocus = false;
            this.colDataColumnStatus.OptionsColumn.AllowIncrementalSearch = false;
            this.colDataColumnStatus.OptionsColumn.AllowMove = false;
            this.colDataColumnStatus.OptionsColumn.AllowSize = false;
            this.colDataColumnStatus.OptionsColumn.FixedWidth = true;
            this.colDataColumnStatus.OptionsColumn.ReadOnly = true;
            this.colDataColumnStatus.OptionsColumn.ShowCaption = false;
            this.colDataColumnStatus.OptionsColumn.ShowInCustomizationForm = false;
            this.colDataColumnStatus.OptionsFilter.AllowAutoFilter = false;
            this.colDataColumnStatus.OptionsFilter.AllowFilter = false;
            this.colDataColumnStatus.OptionsFilter.ImmediateUpdateAutoFilter = false;
            this.colDataColumnStatus.Visible = true;
            this.colDataColumnStatus.VisibleIndex = 0;
            this.colDataColumnStatus.Width = 50;
            // 
            // repositoryItemCheckEditStatus
            // 
            this.repositoryItemCheckEditStatus.AllowFocused = false;
            this.repositoryItemCheckEditStatus.AutoHeight = false;
            this.repositoryItemCheckEditStatus.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
            this.repositoryItemCheckEditStatus.Name = "repositoryItemCheckEditStatus";
            this.repositoryItemCheckEditStatus.PictureChecked = ((System.Drawing.Image)(resources.GetObject("repositoryItemCheckEditStatus.PictureChecked")));
            this.repositoryItemCheckEditStatus.PictureGrayed = ((System.Drawing.Image)(resources.GetObject("repositoryItemCheckEditStatus.PictureGrayed")));
            this.repositoryItemCheckEditStatus.ReadOnly = true;
            // 
            // panelGridButton
            // 
            this.panelGridButton.Controls.Add(this.toolStripGrid);
            this.panelGridButton.Dock = System.Windows.Forms.DockStyle.Right;
            this.panelGridButton.Location = new System.Drawing.Point(534, 0);
            this.panelGridButton.Name = "panelGridButton";
            this.panelGridButton.Size = new System.Drawing.Size(52, 110);
            this.panelGridButton.TabIndex = 14;
            // 
            // toolStripGrid
            // 
            this.toolStripGrid.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.toolStripGrid.AutoSize = false;
            this.toolStripGrid.BackColor = System.Drawing.Color.Transparent;
            this.toolStripGrid.Dock = System.Windows.Forms.DockStyle.None;
            this.toolStripGrid.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripGrid.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.expandCollapseToolStripButton});
            this.toolStripGrid.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow;
            this.toolStripGrid.Location = new System.Drawing.Point(0, 0);
            this.toolStripGrid.Name = "toolStripGrid";
            this.toolStripGrid.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            this.toolStripGrid.Size = new System.Drawing.Size(50, 112);
            this.toolStripGrid.Stretch = true;
            this.toolStripGrid.TabIndex = 11;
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
            this.expandCollapseToolStripButton.ButtonClick += new System.EventHandler(this.expandCollapseToolStripButton_ButtonClick);
            // 
            // expandAllToolStripMenuItem
            // 
            this.expandAllToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("expandAllToolStripMenuItem.Image")));
            this.expandAllToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.expandAllToolStripMenuItem.Name = "expandAllToolStripMenuItem";
            this.expandAllToolStripMenuItem.Size = new System.Drawing.Size(144, 38);
            this.expandAllToolStripMenuItem.Text = "Expand All";
            this.expandAllToolStripMenuItem.Click += new System.EventHandler(this.expandAllToolStripMenuItem_Click);
            // 
            // collapseAllToolStripMenuItem
            // 
            this.collapseAllToolStripMenuItem.Image = ((System.Drawing.Image)(resources.GetObject("collapseAllToolStripMenuItem.Image")));
            this.collapseAllToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.collapseAllToolStripMenuItem.Name = "collapseAllToolStripMenuItem";
            this.collapseAllToolStripMenuItem.Size = new System.Drawing.Size(144, 38);
            this.collapseAllToolStripMenuItem.Text = "Collapse All";
            this.collapseAllToolStripMenuItem.Click += new System.EventHandler(this.collapseAllToolStripMenuItem_Click);
            // 
            // actionPadGui
            // 
            this.actionPadGui.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.actionPadGui.BackColor = System.Drawing.Color.Transparent;
            this.actionPadGui.Controls.Add(this.tableLayoutPanel);
            this.actionPadGui.CutHorizontal = 11;
            this.actionPadGui.CutVertical = 11;
            this.actionPadGui.Font = new System.Drawing.Font("Tahoma", 8.25F);
            this.actionPadGui.Location = new System.Drawing.Point(3, 119);
            this.actionPadGui.Margin = 8;
            this.actionPadGui.Name = "actionPadGui";
            this.actionPadGui.Size = new System.Drawing.Size(586, 152);
            this.actionPadGui.TabIndex = 23;
            // 
            // tableLayoutPanel
            // 
            this.tableLayoutPanel.ColumnCount = 5;
            this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20F));
            this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20F));
            this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20F));
            this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20F));
            this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20F));
            this.tableLayoutPanel.Controls.Add(this.actionButton7, 0, 2);
            this.tableLayoutPanel.Controls.Add(this.actionButton6, 4, 1);
            this.tableLayoutPanel.Controls.Add(this.actionButton5, 3, 1);
            this.tableLayoutPanel.Controls.Add(this.actionButton4, 2, 1);
            this.tableLayoutPanel.Controls.Add(this.actionButton3, 1, 1);
            this.tableLayoutPanel.Controls.Add(this.actionButton2, 0, 1);
            this.tableLayoutPanel.Controls.Add(this.actionButton1, 4, 0);
            this.tableLayoutPanel.Controls.Add(this.buttonCancelAdjustments, 3, 0);
            this.tableLayoutPanel.Controls.Add(this.buttonCreateEmptyClosedShift, 2, 0);
            this.tableLayoutPanel.Controls.Add(this.actionButton8, 1, 2);
            this.tableLayoutPanel.Controls.Add(this.actionButton11, 4, 2);
            this.tableLayoutPanel.Controls.Add(this.actionButton10, 3, 2);
            this.tableLayoutPanel.Controls.Add(this.actionButton9, 2, 2);
            this.tableLayoutPanel.Controls.Add(this.buttonGoBackAfterAction, 0, 0);
            this.tableLayoutPanel.Controls.Add(this.buttonUpdateAccountingDate, 1, 0);
            this.tableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel.Name = "tableLayoutPanel";
            this.tableLayoutPanel.RowCount = 3;
            this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333F));
            this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33334F));
            this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33334F));
            this.tableLayoutPanel.Size = new System.Drawing.Size(586, 152);
            this.tableLayoutPanel.TabIndex = 24;
            // 
            // actionButton7
            // 
            this.actionButton7.AutoCloseDropDown = true;
            this.actionButton7.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton7.Blocked = false;
            this.actionButton7.Dock = System.Windows.Forms.DockStyle.Fill;
            this.actionButton7.Enabled = false;
            this.actionButton7.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.actionButton7.ForeColor = System.Drawing.Color.Black;
            this.actionButton7.GroupBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton7.Location = new System.Drawing.Point(2, 100);
            this.actionButton7.Margin = new System.Windows.Forms.Padding(2, 0, 0, 1);
            this.actionButton7.MinimumSize = new System.Drawing.Size(48, 48);
            this.actionButton7.Name = "actionButton7";
            this.actionButton7.Shade = false;
            this.actionButton7.ShadingStyle = TorvoZo.Windows.Forms.ActionButton.ShadingStyleType.None;
            this.actionButton7.Size = new System.Drawing.Size(115, 51);
            this.actionButton7.TabIndex = 19;
            this.actionButton7.UseBlocked = false;
            this.actionButton7.UseVisualStyleBackColor = true;
            // 
            // actionButton6
            // 
            this.actionButton6.AutoCloseDropDown = true;
            this.actionButton6.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton6.Blocked = false;
            this.actionButton6.Dock = System.Windows.Forms.DockStyle.Fill;
            this.actionButton6.Enabled = false;
            this.actionButton6.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.actionButton6.ForeColor = System.Drawing.Color.Black;
            this.actionButton6.GroupBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton6.Location = new System.Drawing.Point(468, 50);
            this.actionButton6.Margin = new System.Windows.Forms.Padding(0, 0, 2, 0);
            this.actionButton6.MinimumSize = new System.Drawing.Size(48, 48);
            this.actionButton6.Name = "actionButton6";
            this.actionButton6.Shade = false;
            this.actionButton6.ShadingStyle = TorvoZo.Windows.Forms.ActionButton.ShadingStyleType.None;
            this.actionButton6.Size = new System.Drawing.Size(116, 50);
            this.actionButton6.TabIndex = 19;
            this.actionButton6.UseBlocked = false;
            this.actionButton6.UseVisualStyleBackColor = true;
            // 
            // actionButton5
            // 
            this.actionButton5.AutoCloseDropDown = true;
            this.actionButton5.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton5.Blocked = false;
            this.actionButton5.Dock = System.Windows.Forms.DockStyle.Fill;
            this.actionButton5.Enabled = false;
            this.actionButton5.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.actionButton5.ForeColor = System.Drawing.Color.Black;
            this.actionButton5.GroupBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton5.Location = new System.Drawing.Point(351, 50);
            this.actionButton5.Margin = new System.Windows.Forms.Padding(0);
            this.actionButton5.MinimumSize = new System.Drawing.Size(48, 48);
            this.actionButton5.Name = "actionButton5";
            this.actionButton5.Shade = false;
            this.actionButton5.ShadingStyle = TorvoZo.Windows.Forms.ActionButton.ShadingStyleType.None;
            this.actionButton5.Size = new System.Drawing.Size(117, 50);
            this.actionButton5.TabIndex = 19;
            this.actionButton5.UseBlocked = false;
            this.actionButton5.UseVisualStyleBackColor = true;
            // 
            // actionButton4
            // 
            this.actionButton4.AutoCloseDropDown = true;
            this.actionButton4.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton4.Blocked = false;
            this.actionButton4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.actionButton4.Enabled = false;
            this.actionButton4.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.actionButton4.ForeColor = System.Drawing.Color.Black;
            this.actionButton4.GroupBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton4.Location = new System.Drawing.Point(234, 50);
            this.actionButton4.Margin = new System.Windows.Forms.Padding(0);
            this.actionButton4.MinimumSize = new System.Drawing.Size(48, 48);
            this.actionButton4.Name = "actionButton4";
            this.actionButton4.Shade = false;
            this.actionButton4.ShadingStyle = TorvoZo.Windows.Forms.ActionButton.ShadingStyleType.None;
            this.actionButton4.Size = new System.Drawing.Size(117, 50);
            this.actionButton4.TabIndex = 19;
            this.actionButton4.UseBlocked = false;
            this.actionButton4.UseVisualStyleBackColor = true;
            // 
            // actionButton3
            // 
            this.actionButton3.AutoCloseDropDown = true;
            this.actionButton3.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton3.Blocked = false;
            this.actionButton3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.actionButton3.Enabled = false;
            this.actionButton3.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.actionButton3.ForeColor = System.Drawing.Color.Black;
            this.actionButton3.GroupBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton3.Location = new System.Drawing.Point(117, 50);
            this.actionButton3.Margin = new System.Windows.Forms.Padding(0);
            this.actionButton3.MinimumSize = new System.Drawing.Size(48, 48);
            this.actionButton3.Name = "actionButton3";
            this.actionButton3.Shade = false;
            this.actionButton3.ShadingStyle = TorvoZo.Windows.Forms.ActionButton.ShadingStyleType.None;
            this.actionButton3.Size = new System.Drawing.Size(117, 50);
            this.actionButton3.TabIndex = 19;
            this.actionButton3.UseBlocked = false;
            this.actionButton3.UseVisualStyleBackColor = true;
            // 
            // actionButton2
            // 
            this.actionButton2.AutoCloseDropDown = true;
            this.actionButton2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton2.Blocked = false;
            this.actionButton2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.actionButton2.Enabled = false;
            this.actionButton2.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.actionButton2.ForeColor = System.Drawing.Color.Black;
            this.actionButton2.GroupBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton2.Location = new System.Drawing.Point(2, 50);
            this.actionButton2.Margin = new System.Windows.Forms.Padding(2, 0, 0, 0);
            this.actionButton2.MinimumSize = new System.Drawing.Size(48, 48);
            this.actionButton2.Name = "actionButton2";
            this.actionButton2.Shade = false;
            this.actionButton2.ShadingStyle = TorvoZo.Windows.Forms.ActionButton.ShadingStyleType.None;
            this.actionButton2.Size = new System.Drawing.Size(115, 50);
            this.actionButton2.TabIndex = 19;
            this.actionButton2.UseBlocked = false;
            this.actionButton2.UseVisualStyleBackColor = true;
            // 
            // actionButton1
            // 
            this.actionButton1.AutoCloseDropDown = true;
            this.actionButton1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton1.Blocked = false;
            this.actionButton1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.actionButton1.Enabled = false;
            this.actionButton1.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.actionButton1.ForeColor = System.Drawing.Color.Black;
            this.actionButton1.GroupBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton1.Location = new System.Drawing.Point(468, 2);
            this.actionButton1.Margin = new System.Windows.Forms.Padding(0, 2, 2, 0);
            this.actionButton1.MinimumSize = new System.Drawing.Size(48, 48);
            this.actionButton1.Name = "actionButton1";
            this.actionButton1.Shade = false;
            this.actionButton1.ShadingStyle = TorvoZo.Windows.Forms.ActionButton.ShadingStyleType.None;
            this.actionButton1.Size = new System.Drawing.Size(116, 48);
            this.actionButton1.TabIndex = 19;
            this.actionButton1.UseBlocked = false;
            this.actionButton1.UseVisualStyleBackColor = true;
            // 
            // buttonCancelAdjustments
            // 
            this.buttonCancelAdjustments.AutoCloseDropDown = true;
            this.buttonCancelAdjustments.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.buttonCancelAdjustments.Blocked = false;
            this.buttonCancelAdjustments.Dock = System.Windows.Forms.DockStyle.Fill;
            this.buttonCancelAdjustments.Enabled = false;
            this.buttonCancelAdjustments.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonCancelAdjustments.ForeColor = System.Drawing.Color.Black;
            this.buttonCancelAdjustments.GroupBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.buttonCancelAdjustments.Location = new System.Drawing.Point(351, 2);
            this.buttonCancelAdjustments.Margin = new System.Windows.Forms.Padding(0, 2, 0, 0);
            this.buttonCancelAdjustments.MinimumSize = new System.Drawing.Size(48, 48);
            this.buttonCancelAdjustments.Name = "buttonCancelAdjustments";
            this.buttonCancelAdjustments.Shade = false;
            this.buttonCancelAdjustments.ShadingStyle = TorvoZo.Windows.Forms.ActionButton.ShadingStyleType.None;
            this.buttonCancelAdjustments.Size = new System.Drawing.Size(117, 48);
            this.buttonCancelAdjustments.TabIndex = 25;
            this.buttonCancelAdjustments.Text = "CancelAdjustments";
            this.buttonCancelAdjustments.UseBlocked = false;
            this.buttonCancelAdjustments.UseVisualStyleBackColor = true;
            this.buttonCancelAdjustments.Click += new System.EventHandler(this.ButtonAction_Click);
            // 
            // buttonCreateEmptyClosedShift
            // 
            this.buttonCreateEmptyClosedShift.AutoCloseDropDown = true;
            this.buttonCreateEmptyClosedShift.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.buttonCreateEmptyClosedShift.Blocked = false;
            this.buttonCreateEmptyClosedShift.Dock = System.Windows.Forms.DockStyle.Fill;
            this.buttonCreateEmptyClosedShift.Enabled = false;
            this.buttonCreateEmptyClosedShift.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonCreateEmptyClosedShift.ForeColor = System.Drawing.Color.Black;
            this.buttonCreateEmptyClosedShift.GroupBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.buttonCreateEmptyClosedShift.Location = new System.Drawing.Point(234, 2);
            this.buttonCreateEmptyClosedShift.Margin = new System.Windows.Forms.Padding(0, 2, 0, 0);
            this.buttonCreateEmptyClosedShift.MinimumSize = new System.Drawing.Size(48, 48);
            this.buttonCreateEmptyClosedShift.Name = "buttonCreateEmptyClosedShift";
            this.buttonCreateEmptyClosedShift.Shade = false;
            this.buttonCreateEmptyClosedShift.ShadingStyle = TorvoZo.Windows.Forms.ActionButton.ShadingStyleType.None;
            this.buttonCreateEmptyClosedShift.Size = new System.Drawing.Size(117, 48);
            this.buttonCreateEmptyClosedShift.TabIndex = 19;
            this.buttonCreateEmptyClosedShift.Text = "CreateEmptyClosedShift";
            this.buttonCreateEmptyClosedShift.UseBlocked = false;
            this.buttonCreateEmptyClosedShift.UseVisualStyleBackColor = true;
            this.buttonCreateEmptyClosedShift.Click += new System.EventHandler(this.ButtonAction_Click);
            // 
            // actionButton8
            // 
            this.actionButton8.AutoCloseDropDown = true;
            this.actionButton8.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton8.Blocked = false;
            this.actionButton8.Dock = System.Windows.Forms.DockStyle.Fill;
            this.actionButton8.Enabled = false;
            this.actionButton8.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.actionButton8.ForeColor = System.Drawing.Color.Black;
            this.actionButton8.GroupBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton8.Location = new System.Drawing.Point(117, 100);
            this.actionButton8.Margin = new System.Windows.Forms.Padding(0, 0, 0, 1);
            this.actionButton8.MinimumSize = new System.Drawing.Size(48, 48);
            this.actionButton8.Name = "actionButton8";
            this.actionButton8.Shade = false;
            this.actionButton8.ShadingStyle = TorvoZo.Windows.Forms.ActionButton.ShadingStyleType.None;
            this.actionButton8.Size = new System.Drawing.Size(117, 51);
            this.actionButton8.TabIndex = 19;
            this.actionButton8.UseBlocked = false;
            this.actionButton8.UseVisualStyleBackColor = true;
            // 
            // actionButton11
            // 
            this.actionButton11.AutoCloseDropDown = true;
            this.actionButton11.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton11.Blocked = false;
            this.actionButton11.Dock = System.Windows.Forms.DockStyle.Fill;
            this.actionButton11.Enabled = false;
            this.actionButton11.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.actionButton11.ForeColor = System.Drawing.Color.Black;
            this.actionButton11.GroupBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton11.Location = new System.Drawing.Point(468, 100);
            this.actionButton11.Margin = new System.Windows.Forms.Padding(0, 0, 2, 1);
            this.actionButton11.MinimumSize = new System.Drawing.Size(48, 48);
            this.actionButton11.Name = "actionButton11";
            this.actionButton11.Shade = false;
            this.actionButton11.ShadingStyle = TorvoZo.Windows.Forms.ActionButton.ShadingStyleType.None;
            this.actionButton11.Size = new System.Drawing.Size(116, 51);
            this.actionButton11.TabIndex = 22;
            this.actionButton11.UseBlocked = false;
            this.actionButton11.UseVisualStyleBackColor = true;
            // 
            // actionButton10
            // 
            this.actionButton10.AutoCloseDropDown = true;
            this.actionButton10.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton10.Blocked = false;
            this.actionButton10.Dock = System.Windows.Forms.DockStyle.Fill;
            this.actionButton10.Enabled = false;
            this.actionButton10.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.actionButton10.ForeColor = System.Drawing.Color.Black;
            this.actionButton10.GroupBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton10.Location = new System.Drawing.Point(351, 100);
            this.actionButton10.Margin = new System.Windows.Forms.Padding(0, 0, 0, 1);
            this.actionButton10.MinimumSize = new System.Drawing.Size(48, 48);
            this.actionButton10.Name = "actionButton10";
            this.actionButton10.Shade = false;
            this.actionButton10.ShadingStyle = TorvoZo.Windows.Forms.ActionButton.ShadingStyleType.None;
            this.actionButton10.Size = new System.Drawing.Size(117, 51);
            this.actionButton10.TabIndex = 21;
            this.actionButton10.UseBlocked = false;
            this.actionButton10.UseVisualStyleBackColor = true;
            // 
            // actionButton9
            // 
            this.actionButton9.AutoCloseDropDown = true;
            this.actionButton9.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton9.Blocked = false;
            this.actionButton9.Dock = System.Windows.Forms.DockStyle.Fill;
            this.actionButton9.Enabled = false;
            this.actionButton9.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.actionButton9.ForeColor = System.Drawing.Color.Black;
            this.actionButton9.GroupBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.actionButton9.Location = new System.Drawing.Point(234, 100);
            this.actionButton9.Margin = new System.Windows.Forms.Padding(0, 0, 0, 1);
            this.actionButton9.MinimumSize = new System.Drawing.Size(48, 48);
            this.actionButton9.Name = "actionButton9";
            this.actionButton9.Shade = false;
            this.actionButton9.ShadingStyle = TorvoZo.Windows.Forms.ActionButton.ShadingStyleType.None;
            this.actionButton9.Size = new System.Drawing.Size(117, 51);
            this.actionButton9.TabIndex = 20;
            this.actionButton9.UseBlocked = false;
            this.actionButton9.UseVisualStyleBackColor = true;
            // 
            // buttonGoBackAfterAction
            // 
            this.buttonGoBackAfterAction.AutoCloseDropDown = true;
            this.buttonGoBackAfterAction.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.buttonGoBackAfterAction.Blocked = false;
            this.buttonGoBackAfterAction.Dock = System.Windows.Forms.DockStyle.Fill;
            this.buttonGoBackAfterAction.Enabled = false;
            this.buttonGoBackAfterAction.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonGoBackAfterAction.ForeColor = System.Drawing.Color.Black;
            this.buttonGoBackAfterAction.GroupBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.buttonGoBackAfterAction.Location = new System.Drawing.Point(2, 2);
            this.buttonGoBackAfterAction.Margin = new System.Windows.Forms.Padding(2, 2, 0, 0);
            this.buttonGoBackAfterAction.MinimumSize = new System.Drawing.Size(48, 48);
            this.buttonGoBackAfterAction.Name = "buttonGoBackAfterAction";
            this.buttonGoBackAfterAction.Shade = false;
            this.buttonGoBackAfterAction.ShadingStyle = TorvoZo.Windows.Forms.ActionButton.ShadingStyleType.None;
            this.buttonGoBackAfterAction.Size = new System.Drawing.Size(115, 48);
            this.buttonGoBackAfterAction.TabIndex = 23;
            this.buttonGoBackAfterAction.Text = "GoBackAfterAction";
            this.buttonGoBackAfterAction.UseBlocked = false;
            this.buttonGoBackAfterAction.UseVisualStyleBackColor = true;
            this.buttonGoBackAfterAction.Click += new System.EventHandler(this.ButtonAction_Click);
            // 
            // buttonUpdateAccountingDate
            // 
            this.buttonUpdateAccountingDate.AutoCloseDropDown = true;
            this.buttonUpdateAccountingDate.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.buttonUpdateAccountingDate.Blocked = false;
            this.buttonUpdateAccountingDate.Dock = System.Windows.Forms.DockStyle.Fill;
            this.buttonUpdateAccountingDate.Enabled = false;
            this.buttonUpdateAccountingDate.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonUpdateAccountingDate.ForeColor = System.Drawing.Color.Black;
            this.buttonUpdateAccountingDate.GroupBackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
            this.buttonUpdateAccountingDate.Location = new System.Drawing.Point(117, 2);
            this.buttonUpdateAccountingDate.Margin = new System.Windows.Forms.Padding(0, 2, 0, 0);
            this.buttonUpdateAccountingDate.MinimumSize = new System.Drawing.Size(48, 48);
            this.buttonUpdateAccountingDate.Name = "buttonUpdateAccountingDate";
            this.buttonUpdateAccountingDate.Shade = false;
            this.buttonUpdateAccountingDate.ShadingStyle = TorvoZo.Windows.Forms.ActionButton.ShadingStyleType.None;
            this.buttonUpdateAccountingDate.Size = new System.Drawing.Size(117, 48);
            this.buttonUpdateAccountingDate.TabIndex = 24;
            this.buttonUpdateAccountingDate.Text = "UpdateAccountingDate";
            this.buttonUpdateAccountingDate.UseBlocked = false;
            this.buttonUpdateAccountingDate.UseVisualStyleBackColor = true;
            this.buttonUpdateAccountingDate.Click += new System.EventHandler(this.ButtonAction_Click);
            // 
            // FormSelectShift
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(592, 366);
            this.Name = "FormSelectShift";
            this.Text = "FormSelectShift";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
            this.panelHeader.ResumeLayout(false);
            this.panelHeader.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.panelUserControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataSet4Shift)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tableShift)).EndInit();
            this.panelSelectShift.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEditStatus)).EndInit();
            this.panelGridButton.ResumeLayout(false);
            this.toolStripGrid.ResumeLayout(false);
            this.toolStripGrid.PerformLayout();
            this.actionPadGui.ResumeLayout(false);
            this.tableLayoutPanel.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion

        /// <summary>
        /// Message ids used inside _cLocalizationDomain.
        /// </summary>
        enum LocalizationEnum
        {
            /// <summary>
            /// Each value is cast to int in FindMessage and used as a text id inside the
            /// localization domain.
            /// </summary>
            ExpandAll = 2,
            CollapseAll = 3,
            UpdateAccountingDate = 8,
            CreateEmptyClosedShift = 9,
            CancelAdjustments = 10,
            GoBackToAfterAdjustment = 11,
            GoBackAfterConsulting = 12
        }
    }
}

/*
 * Attaches on-screen touch pads to WinForms controls and DevExpress grids, and shows the matching
 * pad in a borderless form next to the control the user touches. The public Add overloads choose a
 * pad by control type, enlarge rows for finger use, wrap the control through
 * TouchScreenItemWrapperFactory and record it in static maps. Mouse-enter then lays an
 * OverlayPanel over the control, and a click on it calls ShowTouchScreenExtension. That call
 * focuses the control, builds a NoActivationForm holding the shared SideBar and the pad, positions
 * it and shows it. All state is static and shared across forms; Remove, the Disposed handlers and
 * GarbageCollector undo registrations, restore saved heights and dispose shared pads that nothing
 * uses any more.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows;
using System.Windows.Forms;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using TorvoZo.Windows.Forms.CrystalReportControls;
using TorvoZo.Windows.Forms.GridControls;
using Control = System.Windows.Forms.Control;
using Screen = System.Windows.Forms.Screen;
using TextBox = System.Windows.Forms.TextBox;

namespace TorvoZo.Windows.Forms
{
    /// <summary>
    ///     Permette l'integrazione delle features di touchscreen con i principali controlli win.
    /// </summary>
    public class TouchScreenExtension
    {
        #region enums

        /// <summary>
        /// Selects which cached pad GetTouchScreenControl returns; the values serve only as keys
        /// inside this class, and NumericKeyboardPad maps to a KeyboardPad configured for digits
        /// instead of a separate pad type.
        /// </summary>
        private enum TouchScreenControlType
        {
            KeyboardPad = 0,
            NumericKeyboardPad = 1,
            DateTimePickerPad = 2,
            ItemPickerPad = 3,
            GridPad = 4,
            TreeViewPad = 5,
            MenuItemPickerPad = 6,
            ValueEntryPad = 7,
            ScrollPad = 8,
            ListPad = 9
        }

        #endregion

        #region fields

        /// <summary>
        /// When true, a registered control that gains focus opens its pad (see
        /// AssociatedControlGotFocus). The class itself turns it off when a pad opens for a control
        /// inside a FilterDialogBase, and ties it to the visibility of an ObjectFilterDialog whose
        /// first child is a ListBox.
        /// </summary>
        public static bool ShowOnFocus;
        /// <summary>
        /// Copied into SideBar.ShowEscape only when the SideBar is first created, so changing it
        /// afterwards does not affect the existing sidebar.
        /// </summary>
        public static bool SideBarEscape;
        /// <summary>
        /// Nesting depth passed to Trace: methods pre-increment it on entry and post-decrement it
        /// on exit, so it stays balanced when handlers nest, and starting at -1 gives the outermost
        /// call a depth of 0.
        /// </summary>
        private static int _indentation = -1;

        /// <summary>
        /// One lazily created instance per pad kind, shared by every control of that kind; each is
        /// recreated by GetTouchScreenControl once it has been disposed.
        /// </summary>
        private static KeyboardPad _padKeyboard;
        private static KeyboardPad _padNumericKeyboard;
        private static DateTimePickerPad _padDateTimePicker;
        private static ItemPickerPad _padItemPicker;
        private static GridPad _padGrid;
        private static TreeViewPad _padTreeView;
        private static MenuItemPickerPad _padMenuItemPicker;
        private static ValueEntryPad _padValueEntry;
        private static ScrollPad _padScrolling;
        private static ListPad _padList;

        /// <summary>
        /// For each ObjectPadControl, maps every sub-form it opened to the controls registered from
        /// that form, so they can be unregistered when the form closes or the ObjectPadControl is
        /// removed. A form key with a null list means the form was already seen but held no
        /// touch-capable controls.
        /// </summary>
        private static readonly Dictionary<ObjectPadControl, Dictionary<Form, List<Control>>> _formedAddedInTouchScreenFromObjectPad =
            new Dictionary<ObjectPadControl, Dictionary<Form, List<Control>>>();

        /// <summary>
        /// The ActionPadGui that AddOverlay placed over each control;
        /// AssociatedControlRemoveOrDisposed takes it off the parent and disposes it.
        /// </summary>
        private static readonly Dictionary<Control, ActionPadGui> _controlAddOverlayActionPadGui =
            new Dictionary<Control, ActionPadGui>();

        /// <summary>
        /// Main registry from wrapper to primary pad; a wrapper being a key here is what makes its
        /// control count as registered everywhere else in the class.
        /// </summary>
        private static readonly Dictionary<ITouchScreenItemWrapper, Control> _associatedTouchScreenA =
            new Dictionary<ITouchScreenItemWrapper, Control>();

        /// <summary>
        /// Same wrappers keyed by the tab-order path built in AddWrapperInTabOrderList; because the
        /// keys are zero-padded digit strings, sorted order follows nested tab order, which
        /// SelectNext walks to move between controls.
        /// </summary>
        private static readonly SortedList<string, ITouchScreenItemWrapper> _sortedAssociatedTouchScreenA =
            new SortedList<string, ITouchScreenItemWrapper>();

        /// <summary>
        /// Optional secondary pad per control, e.g. an editable ComboBox gets the keyboard in the
        /// main registry and the item picker here. Focus and the public Show prefer this pad, while
        /// a click on the overlay uses it only in the control's right third.
        /// </summary>
        private static readonly Dictionary<Control, Control> _associatedTouchScreenB = new Dictionary<Control, Control>();
        /// <summary>
        /// Original item or row height saved before a control was enlarged. A ListBox stores the
        /// value negated when IntegralHeight was on, and a ListView stores 0 only as a marker that
        /// an image list was added.
        /// </summary>
        private static readonly Dictionary<Control, int> _itemHeightBackup = new Dictionary<Control, int>();

        /// <summary>
        /// Cursor position saved when mouse-enter moves the cursor; mouse-leave restores it, and
        /// Point.Empty means nothing is pending.
        /// </summary>
        private static Point _locationMouse;
        /// <summary>
        /// Overlay panel lying over the control under the pointer; a new one is created on each
        /// mouse-enter and disposed on its own mouse-leave.
        /// </summary>
        private static OverlayPanel _panelOverlay;

        /// <summary>
        /// Pad shown at the moment; together with _itemWrapper it decides whether a show request
        /// opens a pad or closes the open one.
        /// </summary>
        private static Control _controlTouchScreen;
        /// <summary>
        /// Wrapper of the control the shown pad is serving; cleared when the pad form is hidden or
        /// the control is unregistered.
        /// </summary>
        private static ITouchScreenItemWrapper _itemWrapper;

        /// <summary>
        /// Pad form; a new one is created for each show and the previous one is disposed by
        /// AddRemoveEventHandler_Form.
        /// </summary>
        private static NoActivationForm _form;

        /// <summary>
        /// Form holding the served control; moving, resizing or closing it hides the pad form.
        /// </summary>
        private static Form _activeForm;
        /// <summary>
        /// ToolStripItem under the pointer, selected again on mouse-leave so the strip keeps it
        /// highlighted after the overlay goes away.
        /// </summary>
        private static ToolStripItem _toolStripItemToSelect;
        /// <summary>
        /// Single SideBar created on first use and moved from one pad form to the next; it hosts
        /// the current pad and drives the pad form's size.
        /// </summary>
        private static SideBar _sideBar;
        /// <summary>
        /// Control that was focused for the current pad (the ToolStrip for strip items); used to
        /// pick the screen for alignment and to hook LostFocus.
        /// </summary>
        private static Control _controlScreen;

        /// <summary>
        /// Control whose LostFocus is currently hooked, kept so the hook can be detached on the
        /// next visibility change of the pad form.
        /// </summary>
        private static Control _controlLostFocusEvent;
        /// <summary>
        /// Re-entrancy guard for AssociatedControlGotFocus: showing a pad calls Focus, which would
        /// raise GotFocus again while the first call is still running.
        /// </summary>
        private static bool _executeShowOnFocus = true;

        /// <summary>
        /// Forms focus may move to without the pad being hidden: the served form, the pad form and
        /// any added through AddFormToBeTracked; emptied on each new show and when the pad form is
        /// hidden.
        /// </summary>
        private static List<Form> _formsTracked = new List<Form>();

        #endregion

        #region SendMouse Constant/Enum

        /// <summary>
        /// Minimum item or row height in pixels applied to trees, grids and list boxes, also used
        /// as the fixed width of grid editor buttons and the row height forced on list views.
        /// </summary>
        private const int MINIMUM_ITEM_HEIGHT = 32;
        /// <summary>
        /// Passed as the last two arguments of each User32.mouse_event call when a click is
        /// replayed.
        /// </summary>
        private static ulong ZERO = 0;
        /// <summary>
        /// Flags given to User32.mouse_event to replay a press and release over a routed overlay
        /// click.
        /// </summary>
        private const ulong MOUSEEVENTF_LEFTDOWN = 0x8002;
        private const ulong MOUSEEVENTF_LEFTUP = 0x8004;

        #endregion

        #region METHODS

        #region Private Methods

        private static void Trace(string text, int indentation)
        {
        }

        /// <summary>
        /// Returns the cached pad for the requested kind, creating it on first use or after
        /// disposal. AssociatedControlRemoveOrDisposed disposes a cached pad once no registration
        /// refers to it, so a later Add gets a fresh instance here. Returns null for a value
        /// without a branch.
        /// </summary>
        private static Control GetTouchScreenControl(TouchScreenControlType touchScreenControlType)
        {
            if (touchScreenControlType == TouchScreenControlType.DateTimePickerPad)
            {
                if (_padDateTimePicker == null || _padDateTimePicker.IsDisposed)
                {
                    _padDateTimePicker = new DateTimePickerPad();
                }
                return _padDateTimePicker;
            }
            else if (touchScreenControlType == TouchScreenControlType.GridPad)
            {
                if (_padGrid == null || _padGrid.IsDisposed)
                {
                    _padGrid = new GridPad();
                }
                return _padGrid;
            }
            else if (touchScreenControlType == TouchScreenControlType.ItemPickerPad)
            {
                if (_padItemPicker == null || _padItemPicker.IsDisposed)
                {
                    _padItemPicker = new ItemPickerPad();
                }
                return _padItemPicker;
            }
            else if (touchScreenControlType == TouchScreenControlType.KeyboardPad)
            {
                if (_padKeyboard == null || _padKeyboard.IsDisposed)
                {
                    _padKeyboard = new KeyboardPad();
                }
                return _padKeyboard;
            }
            else if (touchScreenControlType == TouchScreenControlType.MenuItemPickerPad)
            {
                if (_padMenuItemPicker == null || _padMenuItemPicker.IsDisposed)
                {
                    _padMenuItemPicker = new MenuItemPickerPad();
                }
                return _padMenuItemPicker;
            }
            else if (touchScreenControlType == TouchScreenControlType.NumericKeyboardPad)
            {
                if (_padNumericKeyboard == null || _padNumericKeyboard.IsDisposed)
                {
                    // The numeric pad is an ordinary KeyboardPad with letter and function keys off
                    // and only the numeric block visible.
                    _padNumericKeyboard = new KeyboardPad();
                    _padNumericKeyboard.AllowFunctionKeys = false;
                    _padNumericKeyboard.AllowKeys = false;
                    _padNumericKeyboard.ShowNumericKeys = true;
                    _padNumericKeyboard.ShowKeys = false;
                }
                return _padNumericKeyboard;
            }
            else if (touchScreenControlType == TouchScreenControlType.TreeViewPad)
            {
                if (_padTreeView == null || _padTreeView.IsDisposed)
                {
                    _padTreeView = new TreeViewPad();
                }
                return _padTreeView;
            }
            else if (touchScreenControlType == TouchScreenControlType.ValueEntryPad)
            {
                if (_padValueEntry == null || _padValueEntry.IsDisposed)
                {
                    _padValueEntry = new ValueEntryPad();
                }
                return _padValueEntry;
            }
            else if (touchScreenControlType == TouchScreenControlType.ScrollPad)
            {
                if (_padScrolling == null || _padScrolling.IsDisposed)
                {
                    _padScrolling = new ScrollPad();
                }
                return _padScrolling;
            }
            else if (touchScreenControlType == TouchScreenControlType.ListPad)
            {
                if (_padList == null || _padList.IsDisposed)
                {
                    _padList = new ListPad();
                }
                return _padList;
            }
            return null;
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Registers a control with the pad that fits its runtime type; the first matching branch
        /// wins. Example: a ComboBox with DropDown style gets the keyboard as main pad and the item
        /// picker as secondary, while a DropDownList ComboBox gets only the picker. Types with no
        /// branch are treated as containers and their children are registered instead, so Add(form)
        /// covers a whole form.
        /// </summary>
        public static void Add(Control controlAssociated)
        {
            // Sweeps disposed registrations first; the _executedAlready flag makes this a no-op
            // until some registration has changed.
            GarbageCollector();
            if (controlAssociated == null)
            {
                return;
            }
            // These tests come before the TextBox test so numeric controls get the numeric pad.
            if ((controlAssociated is NumericUpDown) || (controlAssociated is NumericBox))
            {
                Add(controlAssociated, GetTouchScreenControl(TouchScreenControlType.NumericKeyboardPad));
            }
            else if ((controlAssociated is TextBox) || (controlAssociated is MaskedTextBox))
            {
                Add(controlAssociated, GetTouchScreenControl(TouchScreenControlType.KeyboardPad));
            }
            else if (controlAssociated is DateTimePicker)
            {
                Add(controlAssociated, GetTouchScreenControl(TouchScreenControlType.DateTimePickerPad));
            }
            else if (controlAssociated is ComboBox)
            {
                if (((ComboBox) controlAssociated).DropDownStyle != ComboBoxStyle.DropDownList)
                {
                    Add(controlAssociated, GetTouchScreenControl(TouchScreenControlType.KeyboardPad),
                        GetTouchScreenControl(TouchScreenControlType.ItemPickerPad));
                }
                else
                {
                    Add(controlAssociated, GetTouchScreenControl(TouchScreenControlType.ItemPickerPad));
                }
            }
            else if (controlAssociated is ToolStrip)
            {
                // A null pad tells the two-argument Add to register the strip's combo, text and
                // drop-down items one by one instead of the strip.
                Add(controlAssociated, null);
            }
            else if (controlAssociated is Grid)
            {
                Add(controlAssociated, GetTouchScreenControl(TouchScreenControlType.GridPad));
            }
            else if (controlAssociated is TreeView)
            {
                Add(controlAssociated, GetTouchScreenControl(TouchScreenControlType.TreeViewPad));
            }
            else if (controlAssociated is TabControl)
            {
                var tabControl = (TabControl) controlAssociated;
                // A TabControl is handled only inside a Crystal Report, where its selected page
                // gets a ScrollPad; in any other case neither the TabControl nor its pages are
                // registered.
                if (CrystalReportControlsHelper.IsEmbeddedInCrystalReport(tabControl))
                {
                    Add(tabControl.SelectedTab, GetTouchScreenControl(TouchScreenControlType.ScrollPad));
                }
            }
            else if ((controlAssociated is ListBox) || (controlAssociated is ListView))
            {
                Add(controlAssociated, GetTouchScreenControl(TouchScreenControlType.ListPad));
            }
            else if (controlAssociated is OneToNRelation)
            {
                // The relation control itself gets no pad; only its children are registered.
                AddForControlHierarchy((OneToNRelation) controlAssociated);
            }
            else if (controlAssociated is ObjectPadControl)
            {
                var objectPadControl = (ObjectPadControl) controlAssociated;
                AddForControlHierarchy(objectPadControl);
                // Also follows the forms this control opens, so their controls are registered and
                // unregistered with them.
                AddRemoveEventHandler_ObjectPadControl(false, objectPadControl);
            }
            else if (controlAssociated != null)
            {
                // Any other control is treated as a container and each child goes back through
                // this method, recursing down the hierarchy.
                AddForControlHierarchy(controlAssociated);
            }
        }

        /// <summary>
        /// Attaches or detaches sub-form tracking for an ObjectPadControl. The attach path first
        /// runs the detach path, which unhooks the handlers and unregisters the controls of every
        /// recorded sub-form, and then starts from an empty form map, so attaching twice neither
        /// doubles the handlers nor keeps stale forms.
        /// </summary>
        private static void AddRemoveEventHandler_ObjectPadControl(bool remove, ObjectPadControl objectPadControl)
        {
            if (remove)
            {
                if (objectPadControl != null)
                {
                    objectPadControl.FormOpening -= ObjectPadControl_FormOpening;
                    objectPadControl.FormClosed -= ObjectPadControl_FormClosed;
                }
                if (_formedAddedInTouchScreenFromObjectPad.ContainsKey(objectPadControl))
                {
                    Dictionary<Form, List<Control>> formsAddedInTouchScreenFromObjectPad =
                        _formedAddedInTouchScreenFromObjectPad[objectPadControl];
                    if (formsAddedInTouchScreenFromObjectPad != null && formsAddedInTouchScreenFromObjectPad.Count > 0)
                    {
                        // The keys are copied first because ObjectPadControl_ManageSubForm removes
                        // entries from this same dictionary, and removing during enumeration would
                        // throw.
                        var forms = new Form[formsAddedInTouchScreenFromObjectPad.Count];
                        formsAddedInTouchScreenFromObjectPad.Keys.CopyTo(forms, 0);
                        foreach (Form form in forms)
                        {
                            ObjectPadControl_ManageSubForm(true, form, objectPadControl);
                        }
                    }
                    _formedAddedInTouchScreenFromObjectPad.Remove(objectPadControl);
                }
            }
            else
            {
                if (objectPadControl != null)
                {
                    AddRemoveEventHandler_ObjectPadControl(true, objectPadControl);
                    objectPadControl.FormOpening += ObjectPadControl_FormOpening;
                    objectPadControl.FormClosed += ObjectPadControl_FormClosed;
                    _formedAddedInTouchScreenFromObjectPad[objectPadControl] =
                        new Dictionary<Form, List<Control>>();
                }
            }
        }

        /// <summary>
        /// Registers a sub-form's controls only the first time this ObjectPadControl opens that
        /// form; a form already in its map is left as it is.
        /// </summary>
        private static void ObjectPadControl_FormOpening(object sender, FormOpenEventArgs e)
        {
            var objectPadControl = (ObjectPadControl) sender;
            if (!_formedAddedInTouchScreenFromObjectPad.ContainsKey(objectPadControl) ||
                _formedAddedInTouchScreenFromObjectPad[objectPadControl] == null ||
                !_formedAddedInTouchScreenFromObjectPad[objectPadControl].ContainsKey(
                    e.MyForm))
            {
                ObjectPadControl_ManageSubForm(false, e.MyForm, objectPadControl);
            }
        }

        /// <summary>
        /// Unregisters every control recorded for the closed form and forgets the form.
        /// </summary>
        private static void ObjectPadControl_FormClosed(object sender, FormCloseEventArgs e)
        {
            ObjectPadControl_ManageSubForm(true, e.MyForm, (ObjectPadControl) sender);
        }

        /// <summary>
        /// Depth-first walk that collects touch-capable controls. A matching control is taken whole
        /// and its children are not visited, while any other control with children is descended
        /// into. needTouchScreen turns true on the first match and the list is created lazily, so
        /// both stay untouched when nothing matches.
        /// </summary>
        private static void NeedTouchScreen(Control controlAssociated, ref List<Control> controlsWhichNeedTouchScreen,
            ref bool needTouchScreen)
        {
            if ((controlAssociated is NumericUpDown) || (controlAssociated is NumericBox) ||
                (controlAssociated is TextBox) || (controlAssociated is MaskedTextBox) ||
                (controlAssociated is DateTimePicker) || (controlAssociated is ComboBox) ||
                (controlAssociated is ToolStrip) || (controlAssociated is Grid) || (controlAssociated is TreeView) ||
                (controlAssociated is ListBox) || (controlAssociated is ListView))
            {
                if (controlsWhichNeedTouchScreen == null)
                {
                    controlsWhichNeedTouchScreen = new List<Control>();
                }
                if (controlAssociated is TabControl)
                {
                    var tabControl = (TabControl) controlAssociated;
                    if (CrystalReportControlsHelper.IsEmbeddedInCrystalReport(tabControl))
                    {
                        controlsWhichNeedTouchScreen.Add(tabControl.SelectedTab);
                    }
                }
                else
                {
                    controlsWhichNeedTouchScreen.Add(controlAssociated);
                }
                needTouchScreen = true;
            }
            else if (controlAssociated != null && controlAssociated.HasChildren)
            {
                foreach (Control control in controlAssociated.Controls)
                {
                    NeedTouchScreen(control, ref controlsWhichNeedTouchScreen, ref needTouchScreen);
                }
            }
        }

        /// <summary>
        /// Returns the touch-capable controls under a control that are not registered yet, or null
        /// when there are none. The loop runs over a ToArray copy because entries are removed from
        /// the list while it is walked.
        /// </summary>
        private static List<Control> GetControlsToAddInTouchScreen(Control control)
        {
            if (control == null)
            {
                return null;
            }
            bool needTouchScreen = false;
            List<Control> controlsToAddInTouchScreen = null;
            NeedTouchScreen(control, ref controlsToAddInTouchScreen, ref needTouchScreen);
            if ((needTouchScreen == false) || (controlsToAddInTouchScreen == null) || (controlsToAddInTouchScreen.Count == 0))
            {
                return null;
            }
            foreach (Control controlToAddInTouchScreen in controlsToAddInTouchScreen.ToArray())
            {
                ITouchScreenItemWrapper itemWrapper = TouchScreenItemWrapperFactory.GetItem(controlToAddInTouchScreen, false);
                // A control whose wrapper is already a registry key is dropped so it is not
                // registered a second time.
                if ((itemWrapper != null) && _associatedTouchScreenA.ContainsKey(itemWrapper))
                {
                    controlsToAddInTouchScreen.Remove(controlToAddInTouchScreen);
                }
                else if (controlToAddInTouchScreen is ToolStrip)
                {
                    // se gli item della toolstrip sono già associati, la toolstrip non va aggiunta di nuovo
                    bool controlWrapped;
                    // A ToolStrip is dropped as soon as any of its combo, text or drop-down items
                    // is already registered; controlWrapped keeps a wrapper left from an earlier
                    // item from counting for an item of another kind.
                    foreach (ToolStripItem item in ((ToolStrip) controlToAddInTouchScreen).Items)
                    {
                        controlWrapped = false;
                        if (item is ToolStripComboBox)
                        {
                            controlWrapped = true;
                            itemWrapper = TouchScreenItemWrapperFactory.GetItem(((ToolStripComboBox) item).Control, false);
                        }
                        else if (item is ToolStripTextBox)
                        {
                            controlWrapped = true;
                            itemWrapper = TouchScreenItemWrapperFactory.GetItem(((ToolStripTextBox) item).Control, false);
                        }
                        else if (item is ToolStripDropDownItem)
                        {
                            controlWrapped = true;
                            itemWrapper = TouchScreenItemWrapperFactory.GetItem(item, false);
                        }
                        if (controlWrapped && (itemWrapper != null) && _associatedTouchScreenA.ContainsKey(itemWrapper))
                        {
                            controlsToAddInTouchScreen.Remove(controlToAddInTouchScreen);
                        }
                    }
                }
            }
            return controlsToAddInTouchScreen;
        }

        /// <summary>
        /// When another sub-form becomes visible over an open pad, the pad form is hidden but the
        /// served wrapper is kept. For an ObjectFilterDialog whose first control is a ListBox,
        /// ShowOnFocus follows the dialog: on while it is shown, off once it is hidden.
        /// </summary>
        private static void ObjectPadControl_SubFormVisibleChanged(object sender, EventArgs e)
        {
            var form = (Form) sender;
            if (form.Visible && (form != _form) && (_form != null) && _form.Visible)
            {
                HideExtensionFormPreservingItemWrapper();
            }
            if ((form is ObjectFilterDialog) && (form.Controls.Count > 0) && (form.Controls[0] is ListBox))
            {
                ShowOnFocus = form.Visible;
            }
        }

        /// <summary>
        /// Registers or unregisters the touch-capable controls of one sub-form. With a null owner
        /// it searches the map for the ObjectPadControl that recorded the form, falling back to the
        /// first owner when none did; with no owners at all it does nothing.
        /// </summary>
        private static void ObjectPadControl_ManageSubForm(bool remove, Form form, ObjectPadControl objectPadControl)
        {
            if (form == null)
            {
                return;
            }
            // Example of the fallback: with owners P1 and P2 and the form recorded only under P2,
            // the loop first takes P1, then switches to P2 and stops.
            ObjectPadControl objectPadControlReal = objectPadControl;
            if (objectPadControlReal == null && _formedAddedInTouchScreenFromObjectPad != null)
            {
                foreach (ObjectPadControl formed in _formedAddedInTouchScreenFromObjectPad.Keys)
                {
                    if (objectPadControlReal == null)
                    {
                        objectPadControlReal = formed;
                    }
                    if (_formedAddedInTouchScreenFromObjectPad[formed] != null &&
                        _formedAddedInTouchScreenFromObjectPad[formed].ContainsKey(form))
                    {
                        objectPadControlReal = formed;
                        break;
                    }
                }
            }
            if (objectPadControlReal == null)
            {
                return;
            }
            if (remove)
            {
                if (_formedAddedInTouchScreenFromObjectPad.ContainsKey(objectPadControlReal) &&
                    _formedAddedInTouchScreenFromObjectPad[objectPadControlReal].ContainsKey(form))
                {
                    // Detaching VisibleChanged first stops the handler from reacting while the
                    // form's controls are unregistered.
                    form.VisibleChanged -= ObjectPadControl_SubFormVisibleChanged;
                    List<Control> controlsWhichNeedTouchScreen = _formedAddedInTouchScreenFromObjectPad[objectPadControlReal][form];
                    if (controlsWhichNeedTouchScreen != null && controlsWhichNeedTouchScreen.Count > 0)
                    {
                        foreach (Control controlWhichNeedTouchScreen in controlsWhichNeedTouchScreen)
                        {
                            Remove(controlWhichNeedTouchScreen);
                        }
                    }
                    _formedAddedInTouchScreenFromObjectPad[objectPadControlReal].Remove(form);
                }
            }
            else
            {
                if (!_formedAddedInTouchScreenFromObjectPad[objectPadControlReal].ContainsKey(form))
                {
                    form.VisibleChanged += ObjectPadControl_SubFormVisibleChanged;
                    // The form is marked as seen with a null list before its controls are scanned,
                    // so an opening event that arrives meanwhile finds it already recorded.
                    _formedAddedInTouchScreenFromObjectPad[objectPadControlReal][form] = null;
                    List<Control> controlsWhichNeedTouchScreen = GetControlsToAddInTouchScreen(form);
                    if (controlsWhichNeedTouchScreen != null && controlsWhichNeedTouchScreen.Count > 0)
                    {
                        _formedAddedInTouchScreenFromObjectPad[objectPadControlReal][form] = controlsWhichNeedTouchScreen;
                        foreach (Control controlWhichNeedTouchScreen in controlsWhichNeedTouchScreen)
                        {
                            Add(controlWhichNeedTouchScreen);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers each direct child; Add(Control) then recurses into deeper levels as needed.
        /// </summary>
        private static void AddForControlHierarchy(Control control)
        {
            foreach (Control sonControl in control.Controls)
            {
                Add(sonControl);
            }
        }

        /// <summary>
        /// Prepares a control for touch use, then registers it with the given pad. A ToolStrip with
        /// a null pad has its items registered one by one and the strip itself is never registered.
        /// Tree, grid, list box and list view heights are raised only when smaller than the
        /// minimum, and the original is kept in _itemHeightBackup for Remove.
        /// </summary>
        public static void Add(Control controlAssociated, Control controlTouchScreen)
        {
            GarbageCollector();
            if ((controlAssociated is ToolStrip) && (controlTouchScreen == null))
            {
                foreach (ToolStripItem toolStripItem in ((ToolStrip) controlAssociated).Items)
                {
                    if (toolStripItem is ToolStripComboBox)
                    {
                        var toolStripComboBox = (ToolStripComboBox) toolStripItem;
                        // A DropDownList combo can only pick, so it gets just the item picker; an
                        // editable one gets the keyboard plus the picker as secondary pad.
                        if (toolStripComboBox.DropDownStyle == ComboBoxStyle.DropDownList)
                        {
                            Add(toolStripComboBox.Control,
                                GetTouchScreenControl(TouchScreenControlType.ItemPickerPad));
                        }
                        else
                        {
                            Add(toolStripComboBox.Control,
                                GetTouchScreenControl(TouchScreenControlType.KeyboardPad),
                                GetTouchScreenControl(TouchScreenControlType.ItemPickerPad));
                        }
                    }
                    else if (toolStripItem is ToolStripTextBox)
                    {
                        Add(((ToolStripTextBox) toolStripItem).Control,
                            GetTouchScreenControl(TouchScreenControlType.KeyboardPad));
                    }
                    else if (toolStripItem is ToolStripDropDownItem)
                    {
                        Add(toolStripItem,
                            GetTouchScreenControl(TouchScreenControlType.MenuItemPickerPad));
                    }
                }
                return;
            }
            else if (controlAssociated is TreeView)
            {
                var tree = (TreeView) controlAssociated;
                // Example: a tree with ItemHeight 16 is recorded as 16 and raised to 32; a tree at
                // 40 is left as it is and not recorded, so Remove does not touch it.
                if (tree.ItemHeight < MINIMUM_ITEM_HEIGHT)
                {
                    _itemHeightBackup.Add(tree, tree.ItemHeight);
                    tree.ItemHeight = MINIMUM_ITEM_HEIGHT;
                }
            }
            else if (controlAssociated is Grid)
            {
                var grid = (Grid) controlAssociated;
                var view = (GridView) grid.MainView;
                if (view != null)
                {
                    // Every button of every button-edit column is widened to the minimum, whatever
                    // the row height; Remove later sets these widths to -1 rather than to saved
                    // values.
                    foreach (GridColumn column in view.Columns)
                    {
                        if (column.ColumnEdit is RepositoryItemButtonEdit)
                        {
                            foreach (var button in ((RepositoryItemButtonEdit) column.ColumnEdit).Buttons)
                            {
                                button.Width = MINIMUM_ITEM_HEIGHT;
                            }
                        }
                    }
                    // The row height is saved only when it is raised; the column panel and group
                    // row heights are raised only in that case too and are not saved, and Remove
                    // sets them to -1.
                    if (view.RowHeight < MINIMUM_ITEM_HEIGHT)
                    {
                        _itemHeightBackup.Add(grid, view.RowHeight);
                        view.RowHeight = MINIMUM_ITEM_HEIGHT;
                        if (view.ColumnPanelRowHeight < MINIMUM_ITEM_HEIGHT)
                        {
                            view.ColumnPanelRowHeight = MINIMUM_ITEM_HEIGHT;
                        }
                        if (view.GroupRowHeight < MINIMUM_ITEM_HEIGHT)
                        {
                            view.GroupRowHeight = MINIMUM_ITEM_HEIGHT;
                        }
                    }
                }
            }
            else if (controlAssociated is ListBox)
            {
                var list = (ListBox) controlAssociated;
                // Only lists in normal draw mode are converted to owner drawing; lists that
                // already draw themselves keep their own drawing and height.
                if (list.DrawMode == DrawMode.Normal)
                {
                    int itemHeight = list.ItemHeight;
                    // IntegralHeight is turned off so the list keeps its size with taller items;
                    // the negative sign records that it was on. Example: ItemHeight 13 with
                    // IntegralHeight stores -13, and Remove restores 13 and sets IntegralHeight
                    // back to true.
                    if (list.IntegralHeight)
                    {
                        itemHeight = -itemHeight;
                        list.IntegralHeight = false;
                    }
                    _itemHeightBackup.Add(list, itemHeight);
                    list.DrawMode = DrawMode.OwnerDrawFixed;
                    list.ItemHeight = MINIMUM_ITEM_HEIGHT;
                    // Owner-drawn fixed mode needs this handler to paint the items at the new
                    // height.
                    list.DrawItem += ListBoxDrawItem;
                }
            }
            else if (controlAssociated is ListView)
            {
                var list = (ListView) controlAssociated;
                // The list view's row height follows the small image height, so a 1 by 32 image
                // list gives 32-pixel rows; this is done only when the list has no small image
                // list of its own.
                if (list.SmallImageList == null)
                {
                    var image = new ImageList();
                    image.ImageSize = new Size(1, MINIMUM_ITEM_HEIGHT);
                    list.SmallImageList = image;
                    // Scrollable is flipped twice, which leaves its value unchanged; Remove
                    // repeats the same pair after taking the image list away.
                    list.Scrollable = !list.Scrollable;
                    list.Scrollable = !list.Scrollable;
                    _itemHeightBackup.Add(list, 0);
                }
            }
            // Everything except a pad-less ToolStrip ends here in the core registration, without a
            // secondary pad.
            Add(TouchScreenItemWrapperFactory.GetItem(controlAssociated),
                controlTouchScreen, null);
        }

        /// <summary>
        /// Paints one row of a ListBox converted to owner drawing: background (a plain BackColor
        /// fill when selection is off, so no highlight appears), focus rectangle, then the item's
        /// text vertically centered in the taller row.
        /// </summary>
        private static void ListBoxDrawItem(object sender, DrawItemEventArgs e)
        {
            var list = (ListBox) sender;
            if (list.SelectionMode == SelectionMode.None)
            {
                using (var backBrush = new SolidBrush(list.BackColor))
                {
                    e.Graphics.FillRectangle(backBrush, e.Bounds);
                }
            }
            else
            {
                e.DrawBackground();
            }
            e.DrawFocusRectangle();
            // An index outside the items, such as -1 for an empty list, paints only background and
            // focus rectangle.
            if (e.Index < 0 || e.Index >= list.Items.Count)
            {
                return;
            }
            using (var stringFormat = new StringFormat(StringFormat.GenericDefault))
            {
                stringFormat.LineAlignment = StringAlignment.Center;
                using (var textBrush = new SolidBrush(list.ForeColor))
                {
                    e.Graphics.DrawString(list.Items[e.Index].ToString(), list.Font, textBrush, e.Bounds, stringFormat);
                }
            }
        }

        /// <summary>
        /// Registers a control with a main and a secondary pad, without the height changes of the
        /// two-argument overload.
        /// </summary>
        public static void Add(Control controlAssociated, Control controlTouchScreenA, Control controlTouchScreenB)
        {
            Add(TouchScreenItemWrapperFactory.GetItem(controlAssociated), controlTouchScreenA, controlTouchScreenB);
        }

        /// <summary>
        /// Registers a single ToolStripItem, such as a drop-down button, with one pad.
        /// </summary>
        public static void Add(ToolStripItem toolStripItem, Control controlTouchScreenA)
        {
            Add(TouchScreenItemWrapperFactory.GetItem(toolStripItem), controlTouchScreenA, null);
        }

        /// <summary>
        /// Core registration shared by every Add overload. It first clears any earlier registration
        /// of the same wrapper, so Dictionary.Add below does not meet an existing key, then records
        /// the main pad, the tab-order key and the mouse handlers. Only wrappers whose key is a
        /// Control get a secondary pad and the focus, size, location and visibility handlers;
        /// ToolStripItems get only the mouse handlers.
        /// </summary>
        private static void Add(ITouchScreenItemWrapper itemWrapper, Control controlTouchScreenA, Control controlTouchScreenB)
        {
            AssociatedControlRemoveOrDisposed(null, itemWrapper, false);
            _associatedTouchScreenA.Add(itemWrapper, controlTouchScreenA);
            AddWrapperInTabOrderList(itemWrapper);
            itemWrapper.AddMouseEnterEventHandler(AssociatedControlMouseEnter);
            itemWrapper.AddMouseLeaveEventHandler(AssociatedControlMouseLeave);
            var controlAssociated = TouchScreenItemWrapperFactory.GetItemKey(itemWrapper) as Control;
            if (controlAssociated != null)
            {
                if (controlTouchScreenB != null)
                {
                    _associatedTouchScreenB.Add(controlAssociated, controlTouchScreenB);
                }
                AddRemoveEventHandler_ControlAssociated(false, controlAssociated);
            }
            // Marks the registry as changed so the next GarbageCollector call sweeps again.
            _executedAlready = false;
        }

        /// <summary>
        /// True after a sweep and false after each registration, so GarbageCollector does the work
        /// once per change.
        /// </summary>
        private static bool _executedAlready;

        /// <summary>
        /// Sweeps out registrations of disposed items, then disposes the pads that only those items
        /// used. Pads are gathered from main entries of disposed wrappers and from secondary
        /// entries of disposed controls; each is disposed only if no main entry with a live wrapper
        /// and no secondary entry with a live control still points to it. Example: two text boxes
        /// share the keyboard pad; one is disposed, so the pad is kept for the other.
        /// </summary>
        public static void GarbageCollector()
        {
            if (_executedAlready)
            {
                return;
            }
            var controlsDisposed = new List<Control>();
            var itemWrappersDisposed = new List<ITouchScreenItemWrapper>();
            foreach (ITouchScreenItemWrapper itemWrapper in _associatedTouchScreenA.Keys)
            {
                if (itemWrapper.IsDisposed)
                {
                    controlsDisposed.Add(_associatedTouchScreenA[itemWrapper]);
                    // Wrappers are only collected here and unregistered in the next loop, because
                    // Remove changes _associatedTouchScreenA, which is being enumerated.
                    itemWrappersDisposed.Add(itemWrapper);
                }
            }
            foreach (ITouchScreenItemWrapper itemWrapper in itemWrappersDisposed)
            {
                object itemKey = TouchScreenItemWrapperFactory.GetItemKey(itemWrapper);
                if (itemKey is Control)
                {
                    Remove((Control) itemKey);
                }
                else if (itemKey is ToolStripItem)
                {
                    Remove((ToolStripItem) itemKey);
                }
            }
            foreach (Control controlAssociated in _associatedTouchScreenB.Keys)
            {
                if (controlAssociated.IsDisposed)
                {
                    controlsDisposed.Add(_associatedTouchScreenB[controlAssociated]);
                }
            }
            // Pads are taken from the end of the list and removed one occurrence per pass, so the
            // loop ends after every collected entry has been checked.
            while (controlsDisposed.Count > 0)
            {
                Control controlDisposed = controlsDisposed[controlsDisposed.Count - 1];
                bool remove = true;
                foreach (ITouchScreenItemWrapper itemWrapper in _associatedTouchScreenA.Keys)
                {
                    if (_associatedTouchScreenA[itemWrapper] == controlDisposed && !itemWrapper.IsDisposed)
                    {
                        remove = false;
                        break;
                    }
                }
                if (remove)
                {
                    foreach (Control controlAssociated in _associatedTouchScreenB.Keys)
                    {
                        if (_associatedTouchScreenB[controlAssociated] == controlDisposed && !controlAssociated.IsDisposed)
                        {
                            remove = false;
                            break;
                        }
                    }
                }
                if (remove)
                {
                    controlDisposed.Dispose();
                }
                controlsDisposed.Remove(controlDisposed);
            }
            _executedAlready = true;
        }

        /// <summary>
        /// Builds a sort key by prepending each level's TabIndex as five digits, from the control
        /// up to the top parent, and files the wrapper under it. Example: form 0, panel 3, text box
        /// 12 gives "00000" "00003" "00012"; a strip item at index 2 in a strip with TabIndex 1 on
        /// form 0 gives "00000" "00001" "00002". String order then follows nested tab order.
        /// </summary>
        private static void AddWrapperInTabOrderList(ITouchScreenItemWrapper itemWrapper)
        {
            object item = TouchScreenItemWrapperFactory.GetItemKey(itemWrapper);
            string prefix = string.Empty;
            Control control = item as Control;
            if (item is ToolStripItem)
            {
                var toolStripItem = (ToolStripItem) item;
                ToolStrip toolStrip = toolStripItem.Owner;
                prefix = toolStrip.Items.IndexOf(toolStripItem).ToString("00000");
                control = toolStrip;
            }
            else if ((control != null) && (control.Parent is ToolStrip))
            {
                var toolStrip = (ToolStrip) control.Parent;
                foreach (ToolStripItem toolStripItem in toolStrip.Items)
                {
                    if ((toolStripItem is ToolStripControlHost) &&
                        (((ToolStripControlHost) toolStripItem).Control == control))
                    {
                        prefix = toolStrip.Items.IndexOf(toolStripItem).ToString("00000");
                        control = toolStrip;
                        break;
                    }
                }
            }
            while (control != null)
            {
                // Insert at position 0 puts each parent's index in front, so outer levels decide
                // the order first.
                prefix = prefix.Insert(0, control.TabIndex.ToString("00000"));
                control = control.Parent;
            }
            _sortedAssociatedTouchScreenA[prefix] = itemWrapper;
        }

        /// <summary>
        ///     Rimuove il controllo indipendentemente
        ///     che abbia attributi di ExtensionResource
        /// </summary>
        /// <param name="controlAssociated"></param>
        public static void Remove(Control controlAssociated)
        {
            // Unregisters a control and restores what Add changed. A ToolStrip has its items
            // unregistered one by one; any other control has its wrapper removed and its saved
            // heights, draw mode or image list restored. Children are always visited afterwards,
            // so Remove on a form undoes the registrations of its whole hierarchy.
            if (controlAssociated is ToolStrip)
            {
                // si rimuovono gli item della toolstrip che sono stati associati singolarmente
                foreach (ToolStripItem item in ((ToolStrip) controlAssociated).Items)
                {
                    if (item is ToolStripComboBox)
                    {
                        Remove(((ToolStripComboBox) item).Control);
                    }
                    else if (item is ToolStripTextBox)
                    {
                        Remove(((ToolStripTextBox) item).Control);
                    }
                    else if (item is ToolStripDropDownItem)
                    {
                        Remove(item);
                    }
                }
            }
            else
            {
                ITouchScreenItemWrapper itemWrapper = TouchScreenItemWrapperFactory.GetItem(controlAssociated, false);
                AssociatedControlRemoveOrDisposed(controlAssociated, itemWrapper, false);
                TouchScreenItemWrapperFactory.RemoveItem(itemWrapper);
                if (controlAssociated != null)
                {
                    if (controlAssociated is TreeView)
                    {
                        var tree = (TreeView) controlAssociated;
                        if (_itemHeightBackup.ContainsKey(tree))
                        {
                            tree.ItemHeight = _itemHeightBackup[tree];
                            _itemHeightBackup.Remove(tree);
                        }
                    }
                    else if (controlAssociated is Grid)
                    {
                        var grid = (Grid) controlAssociated;
                        var view = grid.MainView as GridView;
                        if (view != null)
                        {
                            foreach (GridColumn column in view.Columns)
                            {
                                if (column.ColumnEdit is RepositoryItemButtonEdit)
                                {
                                    foreach (var button in ((RepositoryItemButtonEdit) column.ColumnEdit).Buttons)
                                    {
                                        // Button widths go back to -1, not to a saved value.
                                        button.Width = -1;
                                    }
                                }
                            }
                        }
                        if (_itemHeightBackup.ContainsKey(grid))
                        {
                            if (view != null)
                            {
                                view.RowHeight = _itemHeightBackup[grid];
                            }
                            _itemHeightBackup.Remove(grid);
                            if (view != null)
                            {
                                // Column panel and group row heights were never saved, so they are
                                // set to -1 instead of being restored.
                                view.ColumnPanelRowHeight = -1;
                                view.GroupRowHeight = -1;
                            }
                        }
                    }
                    else if (controlAssociated is ListBox)
                    {
                        var list = (ListBox) controlAssociated;
                        if (_itemHeightBackup.ContainsKey(list))
                        {
                            // Normal draw mode is set back and the DrawItem handler detached
                            // before the height is restored; a negative saved value turns
                            // IntegralHeight back on.
                            list.DrawMode = DrawMode.Normal;
                            list.DrawItem -= ListBoxDrawItem;
                            int itemHeight = _itemHeightBackup[list];
                            if (itemHeight < 0)
                            {
                                itemHeight = -itemHeight;
                                list.IntegralHeight = true;
                            }
                            list.ItemHeight = itemHeight;
                            _itemHeightBackup.Remove(list);
                        }
                    }
                    else if (controlAssociated is ListView)
                    {
                        var list = (ListView) controlAssociated;
                        if (_itemHeightBackup.ContainsKey(list))
                        {
                            // The image list attached by Add is taken off, disposed, and the list
                            // view lays out its rows again.
                            ImageList image = list.SmallImageList;
                            list.SmallImageList = null;
                            if (image != null)
                            {
                                image.Dispose();
                            }
                            list.Scrollable = !list.Scrollable;
                            list.Scrollable = !list.Scrollable;
                            _itemHeightBackup.Remove(list);
                        }
                    }
                    else if (controlAssociated is ObjectPadControl)
                    {
                        var objectPadControl = (ObjectPadControl) controlAssociated;
                        // Detaches sub-form tracking and unregisters the controls of every
                        // sub-form this ObjectPadControl opened.
                        AddRemoveEventHandler_ObjectPadControl(true, objectPadControl);
                    }
                }
            }
            if (controlAssociated != null && controlAssociated.HasChildren)
            {
                foreach (Control control in controlAssociated.Controls)
                {
                    Remove(control);
                }
            }
        }

        /// <summary>
        /// Unregisters one ToolStripItem; there is nothing to restore for strip items.
        /// </summary>
        public static void Remove(ToolStripItem toolStripItem)
        {
            ITouchScreenItemWrapper itemWrapper = TouchScreenItemWrapperFactory.GetItem(toolStripItem, false);
            AssociatedControlRemoveOrDisposed(toolStripItem, itemWrapper, false);
            TouchScreenItemWrapperFactory.RemoveItem(itemWrapper);
        }

        /// <summary>
        ///     Aggiunge il controllo touchscreen in overlay sul controllo associato
        /// </summary>
        /// <param name="controlAssociated"></param>
        /// <param name="controlTouchScreen"></param>
        public static void AddOverlay(Control controlAssociated, Control controlTouchScreen)
        {
            // Clears any earlier registration and overlay for the control, so calling AddOverlay
            // again replaces rather than duplicates.
            RemoveOverlay(controlAssociated);
            ITouchScreenItemWrapper itemWrapper = TouchScreenItemWrapperFactory.GetItem(controlAssociated);
            _associatedTouchScreenA.Add(itemWrapper, controlTouchScreen);
            var actionPadGui = new ActionPadGui();
            actionPadGui.AllowActivation = false;
            actionPadGui.Controls.Add(controlTouchScreen);
            actionPadGui.Location = controlAssociated.Location;
            actionPadGui.Size = controlAssociated.Size;
            // Hooking the panel means its own disposal runs AssociatedControlDisposed; the overlay
            // removal detaches that handler before disposing the panel itself.
            AddRemoveEventHandler_ControlAssociated(false, actionPadGui);
            controlAssociated.Parent.Controls.Add(actionPadGui);
            _controlAddOverlayActionPadGui[controlAssociated] = actionPadGui;
            ((ITouchScreenControl)controlTouchScreen).ControlToBeFed = controlAssociated;
            controlTouchScreen.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            controlTouchScreen.Location = new Point(3, 3);
            controlTouchScreen.Size = new Size(actionPadGui.Width - 6, actionPadGui.Height - 6);
            controlTouchScreen.Visible = true;
            // The control's size, location and visibility handlers move, resize and hide the pad's
            // parent, which is this panel, together with the control.
            AddRemoveEventHandler_ControlAssociated(false, controlAssociated);
            actionPadGui.BringToFront();
        }

        /// <summary>
        /// Attaches or detaches the focus, size, location and visibility handlers of a registered
        /// control. The attach path first runs the detach path, so repeated registration does not
        /// double them. For a NumericUpDown, mouse events of its inner parts are hooked too, since
        /// the pointer enters those rather than the control itself. Disposed is detached in
        /// AssociatedControlRemoveOrDisposed, not here.
        /// </summary>
        private static void AddRemoveEventHandler_ControlAssociated(bool remove, Control controlAssociated)
        {
            if (remove)
            {
                if (controlAssociated != null)
                {
                    controlAssociated.LocationChanged -= AssociatedControlLocationChanged;
                    controlAssociated.SizeChanged -= AssociatedControlSizeChanged;
                    controlAssociated.VisibleChanged -= AssociatedControlVisibleChanged;
                    controlAssociated.GotFocus -= AssociatedControlGotFocus;
                    if ((controlAssociated is NumericUpDown) && controlAssociated.HasChildren)
                    {
                        foreach (Control child in controlAssociated.Controls)
                        {
                            child.MouseEnter -= AssociatedControlMouseEnter;
                            child.MouseLeave -= AssociatedControlMouseLeave;
                        }
                    }
                }
            }
            else
            {
                if (controlAssociated != null)
                {
                    AddRemoveEventHandler_ControlAssociated(true, controlAssociated);
                    controlAssociated.LocationChanged += AssociatedControlLocationChanged;
                    controlAssociated.SizeChanged += AssociatedControlSizeChanged;
                    controlAssociated.VisibleChanged += AssociatedControlVisibleChanged;
                    controlAssociated.GotFocus += AssociatedControlGotFocus;
                    controlAssociated.Disposed += AssociatedControlDisposed;
                    if ((controlAssociated is NumericUpDown) && controlAssociated.HasChildren)
                    {
                        foreach (Control child in controlAssociated.Controls)
                        {
                            child.MouseEnter += AssociatedControlMouseEnter;
                            child.MouseLeave += AssociatedControlMouseLeave;
                            child.Disposed += AssociatedControlDisposed;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Runs when a registered control, a NumericUpDown inner part or an overlay panel is
        /// disposed, and unregisters it with fromDispose set, which also runs Remove on it and its
        /// children.
        /// </summary>
        private static void AssociatedControlDisposed(object sender, System.EventArgs e)
        {
            ITouchScreenItemWrapper itemWrapper = TouchScreenItemWrapperFactory.GetItem(sender, false);
            AssociatedControlRemoveOrDisposed((Component) sender,
                                    TouchScreenItemWrapperFactory.GetItem((Control) sender, false), true);
            TouchScreenItemWrapperFactory.RemoveItem(itemWrapper);
        }

        /// <summary>
        /// Central unregistration used by Add, Remove, RemoveOverlay and disposal. It detaches the
        /// mouse handlers, drops the main, tab-order and secondary entries, disposes a cached pad
        /// that no registration uses any longer, clears the current pad and wrapper if they
        /// belonged to this item, then detaches the control's handlers and removes its overlay
        /// panel. Either argument may be null; with both null it does nothing.
        /// </summary>
        private static void AssociatedControlRemoveOrDisposed(Component control, ITouchScreenItemWrapper iWrapper, bool fromDispose)
        {
            if ((control == null) && (iWrapper == null))
            {
                return;
            }
            ITouchScreenItemWrapper itemWrapper = iWrapper != null ? iWrapper : TouchScreenItemWrapperFactory.GetItem(control, false);
            if (itemWrapper != null)
            {
                itemWrapper.RemoveMouseEnterEventHandler(AssociatedControlMouseEnter);
                itemWrapper.RemoveMouseLeaveEventHandler(AssociatedControlMouseLeave);
                if (_associatedTouchScreenA.ContainsKey(itemWrapper))
                {
                    Control controlAssociated = _associatedTouchScreenA[itemWrapper];
                    _associatedTouchScreenA.Remove(itemWrapper);
                    string prefix = string.Empty;
                    // The tab-order list is keyed by path, so the wrapper's key is found by a
                    // linear search over the values, stopping at the first match.
                    foreach (string pref in _sortedAssociatedTouchScreenA.Keys)
                    {
                        if (_sortedAssociatedTouchScreenA[pref] == itemWrapper)
                        {
                            prefix = pref;
                        }
                        if (!string.IsNullOrEmpty(prefix))
                        {
                            break;
                        }
                    }
                    if (!string.IsNullOrEmpty(prefix) && _sortedAssociatedTouchScreenA.ContainsKey(prefix))
                    {
                        _sortedAssociatedTouchScreenA.Remove(prefix);
                    }
                    if (control is Control)
                    {
                        var associated = (Control) control;
                        if (_associatedTouchScreenB.ContainsKey(associated))
                        {
                            _associatedTouchScreenB.Remove(associated);
                        }
                    }
                    TouchScreenItemWrapperFactory.RemoveItem(itemWrapper);
                    // The pad is disposed only when neither registry still refers to it and it is
                    // one of the cached shared pads; pads passed in by callers are not disposed
                    // here. GetTouchScreenControl creates a new one on the next request.
                    if (controlAssociated != null && !_associatedTouchScreenA.ContainsValue(controlAssociated) &&
                        !_associatedTouchScreenB.ContainsValue(controlAssociated))
                    {
                        if ((controlAssociated == _padKeyboard) || (controlAssociated == _padNumericKeyboard) ||
                            (controlAssociated == _padDateTimePicker) || (controlAssociated == _padItemPicker) ||
                            (controlAssociated == _padGrid) || (controlAssociated == _padTreeView) ||
                            (controlAssociated == _padMenuItemPicker) || (controlAssociated == _padValueEntry) ||
                            (controlAssociated == _padScrolling) || (controlAssociated == _padList))
                        {
                            controlAssociated.Hide();
                            controlAssociated.Dispose();
                        }
                    }
                    // If the dropped pad is the shown one, it stops feeding the control and is no
                    // longer current.
                    if (controlAssociated != null && controlAssociated == _controlTouchScreen)
                    {
                        if (_controlTouchScreen is ITouchScreenControl)
                        {
                            ((ITouchScreenControl)_controlTouchScreen).ControlToBeFed = null;
                        }
                        ManageCurrentTouchScreenControl(null);
                    }
                    if ((itemWrapper != null) && (itemWrapper == _itemWrapper))
                    {
                        _itemWrapper = null;
                    }
                }
            }
            if (control != null)
            {
                control.Disposed -= AssociatedControlDisposed;
            }
            if (control is Control)
            {
                var associated = (control as Control);
                AddRemoveEventHandler_ControlAssociated(true, associated);
                if (fromDispose)
                {
                    // On disposal Remove also restores the control and unregisters its children;
                    // Remove calls back into this method with fromDispose false, so the recursion
                    // stops there.
                    Remove(associated);
                }
                // The overlay panel comes off the parent, loses its handlers and is disposed;
                // detaching Disposed first keeps its disposal from re-entering this method.
                if ((associated != null) && _controlAddOverlayActionPadGui.ContainsKey(associated))
                {
                    ActionPadGui actionPadGui = _controlAddOverlayActionPadGui[associated];
                    if ((associated.Parent != null) && associated.Parent.Controls.Contains(actionPadGui))
                    {
                        associated.Parent.Controls.Remove(actionPadGui);
                    }
                    _controlAddOverlayActionPadGui.Remove(associated);
                    AddRemoveEventHandler_ControlAssociated(true, actionPadGui);
                    actionPadGui.Hide();
                    actionPadGui.Disposed -= AssociatedControlDisposed;
                    actionPadGui.Dispose();
                }
                if (control == _controlScreen)
                {
                    _controlScreen = null;
                }
            }
        }

        /// <summary>
        ///     Rimuove l'overlay
        /// </summary>
        /// <param name="controlAssociated"></param>
        public static void RemoveOverlay(Control controlAssociated)
        {
            ITouchScreenItemWrapper itemWrapper = TouchScreenItemWrapperFactory.GetItem(controlAssociated, false);
            AssociatedControlRemoveOrDisposed(controlAssociated, itemWrapper, false);
            TouchScreenItemWrapperFactory.RemoveItem(itemWrapper);
        }

        /// <summary>
        /// Depth-first search that returns the control itself if it is a ComboBox, otherwise the
        /// first ComboBox among its descendants, or null when there is none.
        /// </summary>
        private static ComboBox GetComboBox(Control control)
        {
            if (control is ComboBox)
            {
                return ((ComboBox) control);
            }
            foreach (Control son in control.Controls)
            {
                var selected = GetComboBox(son);
                if (selected != null)
                {
                    return selected;
                }
            }
            return null;
        }

        /// <summary>
        ///     Modifica l'overlay
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private static void AssociatedControlSizeChanged(object sender, System.EventArgs e)
        {
            ITouchScreenItemWrapper itemWrapper = TouchScreenItemWrapperFactory.GetItem(sender);
            if (_associatedTouchScreenA.ContainsKey(itemWrapper) && (_associatedTouchScreenA[itemWrapper].Parent != null))
            {
                _associatedTouchScreenA[itemWrapper].Parent.Size = itemWrapper.Size;
            }
        }

        /// <summary>
        ///     Modifica l'overlay
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private static void AssociatedControlLocationChanged(object sender, System.EventArgs e)
        {
            ITouchScreenItemWrapper itemWrapper = TouchScreenItemWrapperFactory.GetItem(sender);
            if (_associatedTouchScreenA.ContainsKey(itemWrapper) && (_associatedTouchScreenA[itemWrapper].Parent != null))
            {
                _associatedTouchScreenA[itemWrapper].Parent.Location = itemWrapper.Location;
            }
        }

        /// <summary>
        /// Showing or hiding the control shows or hides its pad and the pad's parent the same way.
        /// </summary>
        private static void AssociatedControlVisibleChanged(object sender, System.EventArgs e)
        {
            ITouchScreenItemWrapper itemWrapper = TouchScreenItemWrapperFactory.GetItem(sender);
            if (_associatedTouchScreenA.ContainsKey(itemWrapper))
            {
                _associatedTouchScreenA[itemWrapper].Visible = itemWrapper.Visible;
                if (_associatedTouchScreenA[itemWrapper].Parent != null)
                {
                    _associatedTouchScreenA[itemWrapper].Parent.Visible = itemWrapper.Visible;
                }
            }
        }

        /// <summary>
        /// Opens the control's pad on focus when ShowOnFocus is set, preferring the secondary pad.
        /// If that wrapper and pad are already current nothing is done, because the show method
        /// would otherwise treat the request as a toggle and close the pad. The flag is set back
        /// even when ShowOnFocus is off.
        /// </summary>
        private static void AssociatedControlGotFocus(object sender, System.EventArgs e)
        {
            if (_executeShowOnFocus)
            {
                _executeShowOnFocus = false;
                if (ShowOnFocus)
                {
                    var controlAssociated = sender as Control;
                    ITouchScreenItemWrapper itemWrapper = TouchScreenItemWrapperFactory.GetItem(controlAssociated);
                    Control controlTouchScreen = _associatedTouchScreenB.ContainsKey(controlAssociated)
                                                     ? _associatedTouchScreenB[controlAssociated]
                                                     : _associatedTouchScreenA[itemWrapper];
                    if ((itemWrapper != _itemWrapper) || (controlTouchScreen != _controlTouchScreen))
                    {
                        ManageCurrentTouchScreenControl(null);
                        ShowTouchScreenExtension(itemWrapper, controlTouchScreen);
                    }
                }
                _executeShowOnFocus = true;
            }
        }

        /// <summary>
        /// Hooked only while the pad form is visible. The pad is hidden when focus leaves the
        /// served control for another control on the same form, or for a form that is not tracked;
        /// it stays open when focus moves to the pad form or another tracked form.
        /// </summary>
        private static void AssociatedControlLostFocus(object sender, System.EventArgs e)
        {
            // le form tracciate permettono di decidere al lostfocus se nascondere o no la tastiera
            if ((_form != null) && (sender is Control) &&
                !((Control) sender).ContainsFocus)
            {
                if ((Form.ActiveForm == _activeForm) ||
                    !_formsTracked.Contains(Form.ActiveForm))
                {
                    _form.Hide();
                }
            }
        }

        /// <summary>
        /// Detaches and disposes the current overlay panel and clears the field; a panel already
        /// disposed or disposing is left as it is and the field keeps it.
        /// </summary>
        private static void RemoveOverlayPanel()
        {
            if ((_panelOverlay != null) && !_panelOverlay.Disposing && !_panelOverlay.IsDisposed)
            {
                _panelOverlay.MouseLeave -= OverlayPanelMouseLeave;
                _panelOverlay.MouseClick -= OverlayPanelMouseClick;
                _panelOverlay.Dispose();
                _panelOverlay = null;
            }
        }

        /// <summary>
        ///     Se l'AssociatedControlMouseEnter deriva da un overlayPanel
        ///     non ancora intercettato dal framework devo eliminarlo
        ///     per poterne aggiungere uno controllato
        /// </summary>
        /// <param name="control"></param>
        private static void CheckOverlayPanels(Control control)
        {
            if (control.Name == "OverlayPanel")
            {
                _panelOverlay = control as OverlayPanel;
                RemoveOverlayPanel();
            }
            foreach (Control son in control.Controls)
            {
                CheckOverlayPanels(son);
            }
        }

        /// <summary>
        /// Lays a fresh OverlayPanel over the control the pointer entered, tagged with its wrapper,
        /// so the next click goes to the overlay and opens the pad. A sender that is not
        /// registered, such as a NumericUpDown inner part, is resolved to its parent's wrapper.
        /// When no pad form is visible, the current pad is cleared first.
        /// </summary>
        private static void AssociatedControlMouseEnter(object sender, System.EventArgs e)
        {
            Trace("AssociatedControlMouseEnter - begin", ++_indentation);
            if (sender is Control)
            {
                CheckOverlayPanels(((Control) sender).FindForm());
            }
            ITouchScreenItemWrapper itemWrapper = TouchScreenItemWrapperFactory.GetItem(sender);
            if (!_associatedTouchScreenA.ContainsKey(itemWrapper) && sender is Control)
            {
                itemWrapper = TouchScreenItemWrapperFactory.GetItem(((Control) sender).Parent);
            }
            if ((_form == null) || ((_form != null) && !_form.Visible))
            {
                ManageCurrentTouchScreenControl(null);
            }
            _panelOverlay = new OverlayPanel();
            _panelOverlay.Name = "OverlayPanel";
            _panelOverlay.Tag = itemWrapper;
            _panelOverlay.Location = itemWrapper.Location;
            _panelOverlay.Size = itemWrapper.Size;
            object item = TouchScreenItemWrapperFactory.GetItemKey(itemWrapper);
            _toolStripItemToSelect = item as ToolStripItem;
            var control = item as Control;
            // Mouse routing is on only when the pointer enters a grid, tree or list that the open
            // pad already serves, so a second touch reaches the control itself; for example,
            // entering a served ListBox routes, while entering an unserved one does not.
            _panelOverlay.RouteMouse = ((control is Grid) || (control is TreeView) || (control is ListBox) ||
                                        (control is ListView)) && (_itemWrapper == itemWrapper);
            _panelOverlay.MouseLeave += OverlayPanelMouseLeave;
            _panelOverlay.MouseClick += OverlayPanelMouseClick;
            // A strip item's location is relative to the strip, so the strip's offset is added and
            // the panel goes into the strip's parent.
            if (itemWrapper.Parent is ToolStrip)
            {
                _panelOverlay.Left += itemWrapper.Parent.Left;
                _panelOverlay.Top += itemWrapper.Parent.Top;
                itemWrapper.Parent.Parent.Controls.Add(_panelOverlay);
            }
            else
            {
                Control parent = itemWrapper.Parent;
                // For a control inside a MandatoryPanel or TabControl, the panel is placed in the
                // grandparent, with its location converted through screen coordinates.
                if (parent is MandatoryPanel || parent is TabControl)
                {
                    Point controlLocation = parent.PointToScreen(_panelOverlay.Location);
                    parent = parent.Parent;
                    _panelOverlay.Location = parent.PointToClient(controlLocation);
                }
                parent.Controls.Add(_panelOverlay);
            }
            // se ho integrato un Active X devo farglielo sapere, 
            // per fare ciò faccio muovere 
            // virtualmete il mouse
            if (!_panelOverlay.RouteMouse && control != null)
            {
                // The cursor is moved to one pixel above the control's top edge on screen, and its
                // old position is saved for mouse-leave to restore.
                _locationMouse = Cursor.Position;
                Cursor.Position = new Point(Cursor.Position.X, itemWrapper.PointToScreen(Point.Empty).Y - 1);
            }
            _panelOverlay.BringToFront();
            Trace("AssociatedControlMouseEnter - end", _indentation--);
        }

        /// <summary>
        /// Restores the cursor moved by mouse-enter, if any, and selects the strip item under the
        /// pointer again.
        /// </summary>
        private static void AssociatedControlMouseLeave(object sender, System.EventArgs e)
        {
            Trace("AssociatedControlMouseLeave - begin", ++_indentation);
            if (!_locationMouse.IsEmpty)
            {
                Cursor.Position = _locationMouse;
                _locationMouse = Point.Empty;
            }
            if (_toolStripItemToSelect != null)
            {
                _toolStripItemToSelect.Select();
            }
            Trace("AssociatedControlMouseLeave - end", _indentation--);
        }

        #endregion

        #region Public As Well As Private Methods

        /// <summary>
        /// Public entry that opens the pad of a registered control, preferring the secondary pad.
        /// Disabled controls and disabled wrappers are ignored, and a OneToOneRelation is replaced
        /// by the first ComboBox inside it. Clearing the current pad first means the private
        /// overload opens a pad instead of treating the request as a toggle.
        /// </summary>
        public static void ShowTouchScreenExtension(Control controlAssociated)
        {
            if (controlAssociated != null && controlAssociated.Enabled)
            {
                if (controlAssociated is OneToOneRelation)
                {
                    controlAssociated = GetComboBox(controlAssociated);
                }
                ITouchScreenItemWrapper itemWrapper = TouchScreenItemWrapperFactory.GetItem(controlAssociated);
                if (itemWrapper != null && itemWrapper.Enabled)
                {
                    ManageCurrentTouchScreenControl(null);
                    ShowTouchScreenExtension(itemWrapper, _associatedTouchScreenB.ContainsKey(controlAssociated)
                                                              ? _associatedTouchScreenB[controlAssociated]
                                                              : _associatedTouchScreenA[itemWrapper]);
                }
            }
        }

        /// <summary>
        /// Same as the control overload for a ToolStripItem, using its main pad; an item that
        /// cannot be selected is ignored.
        /// </summary>
        public static void ShowTouchScreenExtension(ToolStripItem toolStripItem)
        {
            if (toolStripItem != null && toolStripItem.CanSelect)
            {
                ITouchScreenItemWrapper itemWrapper = TouchScreenItemWrapperFactory.GetItem(toolStripItem);
                if (itemWrapper != null && itemWrapper.Enabled)
                {
                    ManageCurrentTouchScreenControl(null);
                    ShowTouchScreenExtension(itemWrapper, _associatedTouchScreenA[itemWrapper]);
                }
            }
        }

        /// <summary>
        /// Opens the pad for a wrapper, or closes it when that same pad already serves that
        /// wrapper. An open pad form is hidden first; its VisibleChanged handler then disposes it.
        /// When opening, the control must take focus or nothing is shown. A new pad form is built,
        /// the pad is connected to the control, and the SideBar sizes and places the form before it
        /// is shown.
        /// </summary>
        private static void ShowTouchScreenExtension(ITouchScreenItemWrapper itemWrapper, Control controlTouchScreen)
        {
            Trace("ShowTouchScreenExtension - begin", ++_indentation);
            if ((_form != null) && _form.Visible)
            {
                HideExtensionFormPreservingItemWrapper();
            }
            if ((_controlTouchScreen != controlTouchScreen) || (_itemWrapper != itemWrapper))
            {
                _formsTracked.Clear();
                Control controlScreen = TouchScreenItemWrapperFactory.GetItemKey(itemWrapper) as Control;
                if (controlScreen == null)
                {
                    // Strip items cannot take focus themselves, so their owning ToolStrip is
                    // focused and used for placement.
                    controlScreen = ((ToolStripItem) TouchScreenItemWrapperFactory.GetItemKey(itemWrapper)).Owner;
                }
                // nei filter dialog la tastiera non deve apparire al focus
                if (controlScreen.Parent is FilterDialogBase)
                {
                    ShowOnFocus = false;
                }
                controlScreen.Focus();
                // A control that refuses focus, for example because it is hidden, gets no pad.
                if (!controlScreen.Focused)
                {
                    return;
                }
                // A new form is created on every show; AddRemoveEventHandler_Form disposes the
                // previous one after moving the SideBar out of it.
                var form = new NoActivationForm();
                form.Name = "TouchScreenExtensionNoActivationForm";
                AddRemoveEventHandler_Form(false, form);
                ManageCurrentTouchScreenControl(controlTouchScreen);
                _itemWrapper = itemWrapper;
                AddRemoveEventHandler_ActiveForm(false, null);
                var controlToBeFed = controlTouchScreen as ITouchScreenControl;
                var itemKey = TouchScreenItemWrapperFactory.GetItemKey(itemWrapper);
                if (controlToBeFed != null)
                {
                    controlToBeFed.ControlToBeFed = itemKey as Control;
                }
                else if (controlTouchScreen is MenuItemPickerPad)
                {
                    ((ToolStripItem) itemKey).Select();
                    var dropDown = (ToolStripDropDownItem) itemKey;
                    if (dropDown.DropDownItems != null && dropDown.DropDownItems.Count > 1)
                    {
                        ((MenuItemPickerPad)controlTouchScreen).ToolStripDropDownItem = dropDown;
                    }
                    else
                    {
                        dropDown.PerformClick();
                        return;
                    }
                }
                _controlScreen = controlScreen;
                // The pad is put into the SideBar and the size handler is called directly, so the
                // form is sized and aligned even when the SideBar's size did not change.
                AddRemoveEventHandler_SideBarTouchscreenControl(false, controlTouchScreen);
                SideBarSizeChanged(_sideBar, EventArgs.Empty);
                AddRemoveEventHandler_ActiveForm(false, itemWrapper.FindForm);
                // The served form and the pad form are tracked so that focus moving between them
                // does not hide the pad.
                _formsTracked.Add(_activeForm);
                _formsTracked.Add(_form);
                // Discards cached culture data so later reads reflect the current system settings.
                Application.CurrentCulture.ClearCachedData();
                if (_form != null)
                {
                    _form.Show();
                }
            }
            else
            {
                // Same pad and wrapper already current: the request closes the pad instead.
                _itemWrapper = null;
                _controlScreen = null;
                if (_controlTouchScreen is ITouchScreenControl)
                {
                    ((ITouchScreenControl)_controlTouchScreen).ControlToBeFed = null;
                }
                ManageCurrentTouchScreenControl(null);
            }
            Trace("ShowTouchScreenExtension - end", _indentation--);
        }

        /// <summary>
        /// Replaces or disposes the pad form. Before disposing, the SideBar is taken out so it is
        /// not disposed with the form, and VisibleChanged is detached so hiding does not re-enter
        /// FormVisibleChanged. The add path disposes any previous form, creates the SideBar if
        /// needed and adds it to the new form.
        /// </summary>
        private static void AddRemoveEventHandler_Form(bool remove,  NoActivationForm newForm)
        {
            if (remove)
            {
                if (_form != null)
                {
                    if (_sideBar != null && _form.Controls.Contains(_sideBar))
                    {
                        _form.Controls.Remove(_sideBar);
                    }
                    AddRemoveEventHandler_SideBarTouchscreenControl(true, null);
                    _form.VisibleChanged -= FormVisibleChanged;
                    _form.Hide();
                    _form.Dispose();
                    _form = null;
                }
            }
            else
            {
                if (_form != null)
                {
                    AddRemoveEventHandler_Form(true, null);
                }
                if (newForm != null)
                {
                    _form = newForm;
                    _form.VisibleChanged += FormVisibleChanged;
                    AddRemoveEventHandler_SideBarTouchscreenControl(false, null);
                    if (_sideBar != null)
                    {
                        _form.Controls.Add(_sideBar);
                    }
                }
            }
        }

        /// <summary>
        /// Moves the close, closing, size and move handlers from the previously served form to the
        /// new one; the add path detaches first, so a form is never hooked twice.
        /// </summary>
        private static void AddRemoveEventHandler_ActiveForm(bool remove, Form newForm)
        {
            if (remove)
            {
                if (_activeForm != null)
                {
                    _activeForm.FormClosed -= FormClosed;
                    _activeForm.FormClosing -= FormClosing;
                    _activeForm.SizeChanged -= FormSizeChanged;
                    _activeForm.Move -= FormMove;
                    _activeForm = null;
                }
            }
            else
            {
                if (_activeForm != null)
                {
                    AddRemoveEventHandler_ActiveForm(true, null);
                }
                if (newForm != null)
                {
                    _activeForm = newForm;
                    _activeForm.FormClosed += FormClosed;
                    _activeForm.FormClosing += FormClosing;
                    _activeForm.SizeChanged += FormSizeChanged;
                    _activeForm.Move += FormMove;
                }
            }
        }

        /// <summary>
        /// The remove path empties the SideBar's pad slot; the add path creates the SideBar on
        /// first use, hooking its SizeChanged and copying SideBarEscape, then puts the given pad in
        /// it.
        /// </summary>
        private static void AddRemoveEventHandler_SideBarTouchscreenControl(bool remove, Control newTouchscreenControl)
        {
            if (remove)
            {
                if (_sideBar != null && _sideBar.TouchscreenControl != null)
                {
                    _sideBar.TouchscreenControl = null;
                }
            }
            else
            {
                if (_sideBar != null)
                {
                    AddRemoveEventHandler_SideBarTouchscreenControl(true, null);
                }
                else
                {
                    _sideBar = new SideBar();
                    _sideBar.ShowEscape = SideBarEscape;
                    _sideBar.SizeChanged += SideBarSizeChanged;
                }
                _sideBar.TouchscreenControl = newTouchscreenControl;
            }
        }

        /// <summary>
        /// Sets the current pad. When clearing it while a menu picker shows the sub-items of a
        /// drop-down with more than one of them, that drop-down is detached from the picker first.
        /// </summary>
        private static void ManageCurrentTouchScreenControl(Control newTouchScreen)
        {
            if (newTouchScreen == null && _controlTouchScreen is MenuItemPickerPad)
            {
                var pad = (MenuItemPickerPad) _controlTouchScreen;
                if (pad.ToolStripDropDownItem != null && pad.ToolStripDropDownItem.DropDownItems != null &&
                    pad.ToolStripDropDownItem.DropDownItems.Count > 1)
                {
                    ((MenuItemPickerPad)_controlTouchScreen).ToolStripDropDownItem = null;
                }
            }
            _controlTouchScreen = newTouchScreen;
        }

        /// <summary>
        /// The pad form's client area always matches the SideBar. A pad that asks for a custom
        /// location places the form itself; otherwise the default alignment next to the served
        /// control is used.
        /// </summary>
        private static void SideBarSizeChanged(object sender, EventArgs e)
        {
            var sideBar = (SideBar) sender;
            if (sideBar != null)
            {
                if (_form != null)
                {
                    _form.ClientSize = sideBar.Size;
                }
                var iControl = sideBar.TouchscreenControl as ITouchScreenControl;
                if (iControl != null && iControl.CustomLocation)
                {
                    iControl.ApplyCustomLocation();
                }
                else
                {
                    AlignTouchscreenExtensionDefault();
                }
            }
        }

        /// <summary>
        /// Moving the served form hides the pad form, which its VisibleChanged handler then
        /// disposes.
        /// </summary>
        private static void FormMove(object sender, EventArgs e)
        {
            if (_form != null)
            {
                _form.Hide();
            }
        }

        /// <summary>
        /// Places the pad form centred under the served control if it fits, else centred above it,
        /// else pinned to the screen edge on the roomier side, then pulls it horizontally inside
        /// the working area. Example: working area 1080 high, control at screen Y 900 and 30 high,
        /// form 300 high: room below is 1080-30-900 = 150, too small; room above is 900, so the
        /// form's bottom meets the control's top.
        /// </summary>
        internal static void AlignTouchscreenExtensionDefault()
        {
            if (_controlScreen == null || _controlScreen.IsDisposed || _itemWrapper == null || _form == null || _form.IsDisposed)
            {
                return;
            }
            ITouchScreenItemWrapper itemWrapper = _itemWrapper;
            Form touchscreenExtension = _form;
            Rectangle workingArea = Screen.FromControl(_controlScreen).WorkingArea;
            var locationItemWrapper = itemWrapper.PointToScreen(Point.Empty);
            int bottomItemWrapper = workingArea.Bottom - itemWrapper.Height - locationItemWrapper.Y;
            int topItemWrapper = locationItemWrapper.Y;
            if (touchscreenExtension.Height <= bottomItemWrapper)
            {
                // Centring: a 200-wide control and a 400-wide form give an x offset of (200-400)/2
                // = -100 from the control's left edge.
                touchscreenExtension.Location = itemWrapper.PointToScreen(
                    new Point((itemWrapper.Width - touchscreenExtension.Width) / 2, itemWrapper.Height));
            }
            else if (_form.Height <= topItemWrapper)
            {
                touchscreenExtension.Location = itemWrapper.PointToScreen(
                    new Point((itemWrapper.Width - touchscreenExtension.Width) / 2, -touchscreenExtension.Height));
            }
            else if (bottomItemWrapper >= topItemWrapper)
            {
                touchscreenExtension.Location = new Point(
                    itemWrapper.PointToScreen(
                        new Point((itemWrapper.Width - touchscreenExtension.Width) / 2, 0)).X,
                    workingArea.Bottom - touchscreenExtension.Height);
            }
            else
            {
                touchscreenExtension.Location = new Point(
                    itemWrapper.PointToScreen(
                        new Point((itemWrapper.Width - touchscreenExtension.Width) / 2, 0)).X, workingArea.Top);
            }
            // The left edge is checked first, so a form wider than the working area ends flush
            // with its left side.
            if (touchscreenExtension.Left < workingArea.Left)
            {
                touchscreenExtension.Left = workingArea.Left;
            }
            else if (touchscreenExtension.Right > workingArea.Right)
            {
                touchscreenExtension.Left -= touchscreenExtension.Right - workingArea.Right;
            }
        }

        /// <summary>
        /// Places the pad form just right of the fed control with their bottom edges aligned, then
        /// shifts it left if it overruns the working area's right edge; it is not moved vertically
        /// or clamped on the left. Only pads with a custom location and a fed control are handled.
        /// </summary>
        internal static void AlignTouchscreenExtensionFormBottomRightOutside(ITouchScreenControl iTouchScreenControl)
        {
            if (iTouchScreenControl is Control && iTouchScreenControl.CustomLocation &&
                iTouchScreenControl.ControlToBeFed != null)
            {
                Form touchscreenExtension = ((Control) iTouchScreenControl).FindForm();
                if (touchscreenExtension != null)
                {
                    touchscreenExtension.Location =
                        iTouchScreenControl.ControlToBeFed.PointToScreen(
                            new Point(iTouchScreenControl.ControlToBeFed.Width,
                                      iTouchScreenControl.ControlToBeFed.Height - touchscreenExtension.Height));
                    Rectangle workingArea = Screen.FromControl(iTouchScreenControl.ControlToBeFed).WorkingArea;
                    if (touchscreenExtension.Right > workingArea.Right)
                    {
                        touchscreenExtension.Left -= touchscreenExtension.Right - workingArea.Right;
                    }
                }
            }
        }

        /// <summary>
        /// Lets a pad add a further form, such as a dialog it opens, so focus moving there does not
        /// hide the pad; duplicates and null are ignored, and the list is emptied on the next show.
        /// </summary>
        internal static void AddFormToBeTracked(Form formToBeTracked)
        {
            if ((formToBeTracked != null) && !_formsTracked.Contains(formToBeTracked))
            {
                _formsTracked.Add(formToBeTracked);
            }
        }

        /// <summary>
        /// Resizing the served form hides the pad form.
        /// </summary>
        private static void FormSizeChanged(object sender, System.EventArgs e)
        {
            if (_form != null)
            {
                _form.Hide();
            }
        }

        /// <summary>
        /// The pad form is hidden only if the close has not already been cancelled by a handler
        /// that ran earlier.
        /// </summary>
        private static void FormClosing(object sender, FormClosingEventArgs e)
        {
            if (!e.Cancel && (_form != null))
            {
                _form.Hide();
            }
        }

        /// <summary>
        /// Once the served form has closed, its handlers are detached and it stops being the served
        /// form.
        /// </summary>
        private static void FormClosed(object sender, FormClosedEventArgs e)
        {
            AddRemoveEventHandler_ActiveForm(true, null);
        }

        private static void HideExtensionFormPreservingItemWrapper()
        {
            Trace("HideExtensionFormPreservingItemWrapper - begin", ++_indentation);
            // nascondere la form può scatenare il LostFocus del controllo associato,
            // allora rimetto a posto il campo _itemWrapper;
            ITouchScreenItemWrapper itemWrapperBackup = _itemWrapper;
            _form.Hide();
            _itemWrapper = itemWrapperBackup;
            Trace("HideExtensionFormPreservingItemWrapper - end", _indentation--);
        }

        /// <summary>
        /// Always drops the LostFocus hook from the previous control first. On hide it clears
        /// tracking and the served wrapper, then disposes the current pad form, or for any other
        /// form clears its controls (without disposing them, so a shared pad or SideBar survives)
        /// and closes it. On show it hooks LostFocus on the focused control.
        /// </summary>
        private static void FormVisibleChanged(object sender, EventArgs e)
        {
            Trace("FormVisibleChanged - begin", ++_indentation);
            if (_controlLostFocusEvent != null)
            {
                _controlLostFocusEvent.LostFocus -= AssociatedControlLostFocus;
                _controlLostFocusEvent = null;
            }
            var myForm = sender as Form;
            if (!myForm.Visible)
            {
                _formsTracked.Clear();
                _itemWrapper = null;
                if (_form == myForm)
                {
                    AddRemoveEventHandler_Form(true, null);
                }
                else
                {
                    myForm.Controls.Clear();
                    myForm.Close();
                }
            }
            else if (_controlScreen != null)
            {
                _controlLostFocusEvent = _controlScreen;
                _controlLostFocusEvent.LostFocus += AssociatedControlLostFocus;
            }
            Trace("FormVisibleChanged - end", _indentation--);
        }

        /// <summary>
        /// Opens the pad from a click on the overlay. A click past two thirds of the control's
        /// width picks the secondary pad when there is one: for a 150-wide control, X above 100
        /// does. Grids, trees and lists turn on routing, and a routed click is replayed through
        /// mouse_event at the click position after the pad has been shown.
        /// </summary>
        private static void OverlayPanelMouseClick(object sender, MouseEventArgs e)
        {
            var overlayPanel = (OverlayPanel) sender;
            var itemWrapper = overlayPanel.Tag as ITouchScreenItemWrapper;
            var item = TouchScreenItemWrapperFactory.GetItemKey(itemWrapper) as Control;
            Control controlTouchScreen = _associatedTouchScreenA[itemWrapper];
            if ((item != null) && _associatedTouchScreenB.ContainsKey(item) && (e.X > item.Width*2/3))
            {
                controlTouchScreen = _associatedTouchScreenB[item];
            }
            if (item != null)
            {
                overlayPanel.RouteMouse = (item is Grid) || (item is TreeView) || (item is ListBox) ||
                                          (item is ListView);
            }
            ShowTouchScreenExtension(itemWrapper, controlTouchScreen);
            if (overlayPanel.RouteMouse)
            {
                ulong x = (ulong) e.Location.X;
                ulong y = (ulong) e.Location.Y;
                User32.mouse_event(MOUSEEVENTF_LEFTDOWN, x, y, ZERO, ZERO);
                User32.mouse_event(MOUSEEVENTF_LEFTUP, x, y, ZERO, ZERO);
            }
        }

        /// <summary>
        /// Leaving the overlay disposes it; the next mouse-enter on the control creates a new one.
        /// </summary>
        private static void OverlayPanelMouseLeave(object sender, EventArgs e)
        {
            Trace("OverlayPanelMouseLeave - begin", ++_indentation);
            RemoveOverlayPanel();
            Trace("OverlayPanelMouseLeave - end", _indentation--);
        }

        /// <summary>
        /// Moves the pad to the next or previous visible, enabled registered item on the served
        /// form, in tab order, wrapping at both ends; drop-downs with fewer than two sub-items are
        /// skipped. Example with A, B, C, D and C served: the window ends with previous B, current
        /// C and next D, so forward opens D and backward opens B.
        /// </summary>
        internal static void SelectNext(bool forward)
        {
            ITouchScreenItemWrapper firstSelectable = null;
            ITouchScreenItemWrapper lastSelectable = null;
            ITouchScreenItemWrapper previousSelectable = null;
            ITouchScreenItemWrapper currentSelectable = null;
            ITouchScreenItemWrapper nextSelectable = null;
            foreach (ITouchScreenItemWrapper item in _sortedAssociatedTouchScreenA.Values)
            {
                // si cicla solo tra gli elementi visibili e abilitati della form attiva
                if (item.Visible && item.FindForm == _activeForm && item.Enabled)
                {
                    var dropDown = TouchScreenItemWrapperFactory.GetItemKey(item) as ToolStripDropDownItem;
                    if (dropDown == null || (dropDown.DropDownItems != null && dropDown.DropDownItems.Count >= 2))
                    {
                        // The window lags one step: current takes the old next value, so it
                        // reaches the served item only once the item after it is seen, and then
                        // stops moving.
                        if (firstSelectable == null)
                        {
                            firstSelectable = item;
                            previousSelectable = firstSelectable;
                            currentSelectable = firstSelectable;
                            nextSelectable = firstSelectable;
                        }
                        else if (currentSelectable != _itemWrapper)
                        {
                            previousSelectable = currentSelectable;
                            currentSelectable = nextSelectable;
                            nextSelectable = item;
                        }
                        else if (nextSelectable == currentSelectable)
                        {
                            nextSelectable = item;
                        }
                        lastSelectable = item;
                    }
                }
            }
            // When the served item is the last one, next stops on it and current holds its
            // predecessor, so that predecessor becomes previous. Example with A, B, C, D and D
            // served: previous becomes C.
            if (nextSelectable == _itemWrapper)
            {
                previousSelectable = currentSelectable;
            }
            if (forward)
            {
                if (lastSelectable == _itemWrapper)
                {
                    ShowTouchScreenExtension(firstSelectable);
                }
                else
                {
                    ShowTouchScreenExtension(nextSelectable);
                }
            }
            else
            {
                if (firstSelectable == _itemWrapper)
                {
                    ShowTouchScreenExtension(lastSelectable);
                }
                else
                {
                    ShowTouchScreenExtension(previousSelectable);
                }
            }
        }

        /// <summary>
        /// Dispatches to the public overload matching the wrapper's key; a key that is neither a
        /// Control nor a ToolStripItem, such as null, does nothing.
        /// </summary>
        private static void ShowTouchScreenExtension(ITouchScreenItemWrapper iWrapper)
        {
            object objectIWrapped = TouchScreenItemWrapperFactory.GetItemKey(iWrapper);
            if (objectIWrapped is Control)
            {
                ShowTouchScreenExtension((Control) objectIWrapped);
            }
            else if (objectIWrapped is ToolStripItem)
            {
                ShowTouchScreenExtension((ToolStripItem) objectIWrapped);
            }
        }

        #endregion

        #endregion
    }
}

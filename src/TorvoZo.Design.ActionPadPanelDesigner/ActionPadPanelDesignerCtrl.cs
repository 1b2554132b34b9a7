/*
 * Embeds a form designer host in a Windows Forms user control so a user can edit action pad panels
 * stored as markup. Loading goes through LoadFromXmlString, which docks the host's view into
 * panelDesignerHostView and holds back PanelChanged until the load ends; saving reads the host's
 * markup string. Side tools and toolbar buttons reach the host either as designer commands or as
 * methods of this class found by name, while add and clipboard actions are handled directly. Host
 * events keep the component combo box, the lock button and the enabled state of each tool in step,
 * and most of them raise PanelChanged.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Design;
using System.IO;
using System.Reflection;
using System.Text;
using System.Windows.Forms;

using TorvoZo.Resources;
using TorvoZo.Windows.Forms;

namespace TorvoZo.Design.ActionPadPanelDesigner
{
    /// <summary>
    /// The control owns one designer host at a time in _designerHost, and the public methods
    /// forward to it, so they expect a host and must not be called after Dispose has set it to
    /// null.
    /// </summary>
    public class ActionPadPanelDesignerCtrl : UserControl
    {
        /// <summary>
        /// Registered with Application.AddMessageFilter, so it sees messages of the whole
        /// application thread, not only of this control; it is paired with one host and removed
        /// whenever that host is replaced or disposed.
        /// </summary>
        private MessageFilter _messageFilter;
        /// <summary>
        /// The one host that commands, services and events go through; it is replaced only through
        /// AttachDesignerHost and set to null in Dispose.
        /// </summary>
        private ActionPadPanelDesignerHost _designerHost;
        /// <summary>
        /// Filled once in the constructor and only read afterwards; ActionTool_Click looks the
        /// sender up in it, so a tool wired to that handler without an entry does nothing.
        /// </summary>
        private Hashtable _actionToolTable;
        /// <summary>
        /// Counts pastes since the last copy, cut or component removal; ExecutePasteFromClipboard
        /// multiplies it by 10 to get the paste offset.
        /// </summary>
        private int _pasteCounter;
        /// <summary>
        /// Starts as false and becomes true only when LoadFromXmlString(string, string) finishes,
        /// so no PanelChanged is raised before the first load through this control, even for edits
        /// after Clear.
        /// </summary>
        private bool _propagatePanelChangedEvent;
        /// <summary>
        /// The parent form whose Activated event refreshes the paste button; it is hooked when a
        /// component is added and none is hooked yet, and unhooked when the last component is
        /// removed or the control is disposed.
        /// </summary>
        private Form _activatedForm;

        /// <summary>
        /// Owns the image list and the tooltip created in InitializeComponent and is disposed with
        /// them in Dispose.
        /// </summary>
        private IContainer components;
        /// <summary>
        /// Receives the host's view, docked to fill; AttachDesignerHost empties it before adding a
        /// new view.
        /// </summary>
        private Panel panelDesignerHostView;
        private ToolBarButton toolBarButtonOpen;
        private ToolBarButton toolBarButtonCut;
        private ToolBarButton toolBarButtonCopy;
        private ToolBarButton toolBarButtonPaste;
        private ToolBarButton toolBarButtonDelete;
        private ImageList imageListToolBarRight;
        private ToolBar toolBarRight;
        private ToolBarButton toolBarButtonAdd;
        /// <summary>
        /// Drop-down of the add toolbar button; its three size items act as a radio group through
        /// UpdateMenuItems, and the checked one decides the size used by ExecuteAddActionButton.
        /// </summary>
        private ContextMenu menuAddActionButton;
        private MenuItem menuItemAddActionButtonNormal;
        private MenuItem menuItemAddActionButtonLarge;
        private Button buttonBottoms;
        private Button buttonMiddles;
        private Button buttonTops;
        private Button buttonRights;
        private Button buttonCenters;
        private Button buttonLefts;
        private Button buttonBoth;
        private Button buttonWidth;
        private Button buttonHSEqual;
        private Button buttonHSIncrease;
        private Button buttonHSDecrease;
        private Button buttonVSEqual;
        private Button buttonVSIncrease;
        private Button buttonHSRemove;
        private Button buttonVSDecrease;
        private Button buttonVSRemove;
        private Label lblSizingAligment;
        private Label lblSpacing;
        private Label lblMiscellaneous;
        private Button buttonVertically;
        private Button buttonBringToFront;
        private Button buttonHorizontally;
        private Button buttonSendToBack;
        /// <summary>
        /// A check box despite the name: each change of its check state runs the tab order command,
        /// and while it is checked UpdateEnabledButtons turns off nearly every other tool.
        /// </summary>
        private CheckBox buttonTabOrder;
        /// <summary>
        /// Also a check box; its Checked value mirrors the host's lock state and is set from code
        /// only through UpdateLockControlsButton.
        /// </summary>
        private CheckBox buttonLockControls;
        private Button buttonSelectAll;
        private Button buttonHeight;
        private Panel panelMain;
        private Button buttonFindNonVisible;
        private ToolTip toolTip;
        private MenuItem menuItemAddActionButtonBroad;
        private MenuItem menuItemAddTableLayoutPanel;
        /// <summary>
        /// Lists each Control component as "Name - Type"; picking an entry selects that control in
        /// the designer, and its text shows the primary selection.
        /// </summary>
        private ComboBox cmbSelectedComponents;
        private MenuItem menuItemSeparator1;
        private MenuItem menuItemSeparator0;

        /// <summary>
        /// Order matters: the child controls are created first, the tool table and the properties
        /// command are set up against them, and only then is the host attached and the tools
        /// enabled, so every handler the attach wires finds its fields in place.
        /// </summary>
        public ActionPadPanelDesignerCtrl()
        {
            // Creates every child control and wires their events; all later steps use these
            // fields.
            this.InitializeComponent();

            // Double buffering and ResizeRedraw make the whole client area repaint on each resize,
            // so the border drawn in OnPaint follows the edges instead of leaving old lines
            // behind; UpdateStyles applies the change at once.
            this.DoubleBuffered = true;
            this.SetStyle(ControlStyles.ResizeRedraw, true);
            this.UpdateStyles();

            // Builds the add button's tooltip for the Normal size, which InitializeComponent
            // already checked.
            this.UpdateMenuItems(this.menuItemAddActionButtonNormal);

            // Maps each tool control to what it runs: a CommandID is invoked through the designer
            // host, and a string is the name of a method of this class called through reflection.
            _actionToolTable = new Hashtable();
            // The Add, Open, Cut, Copy and Paste toolbar buttons are handled by
            // ToolBarRight_ButtonClick before any table lookup, so Delete is the only toolbar
            // button listed here.
            _actionToolTable.Add(this.toolBarButtonDelete, StandardCommands.Delete);
            _actionToolTable.Add(this.buttonLefts, StandardCommands.AlignLeft);
            _actionToolTable.Add(this.buttonCenters, StandardCommands.AlignVerticalCenters);
            _actionToolTable.Add(this.buttonRights, StandardCommands.AlignRight);
            _actionToolTable.Add(this.buttonTops, StandardCommands.AlignTop);
            _actionToolTable.Add(this.buttonMiddles, StandardCommands.AlignHorizontalCenters);
            _actionToolTable.Add(this.buttonBottoms, StandardCommands.AlignBottom);
            _actionToolTable.Add(this.buttonWidth, StandardCommands.SizeToControlWidth);
            _actionToolTable.Add(this.buttonHeight, StandardCommands.SizeToControlHeight);
            _actionToolTable.Add(this.buttonBoth, StandardCommands.SizeToControl);
            _actionToolTable.Add(this.buttonHSEqual, StandardCommands.HorizSpaceMakeEqual);
            _actionToolTable.Add(this.buttonHSIncrease, StandardCommands.HorizSpaceIncrease);
            _actionToolTable.Add(this.buttonHSDecrease, StandardCommands.HorizSpaceDecrease);
            _actionToolTable.Add(this.buttonHSRemove, StandardCommands.HorizSpaceConcatenate);
            _actionToolTable.Add(this.buttonVSEqual, StandardCommands.VertSpaceMakeEqual);
            _actionToolTable.Add(this.buttonVSIncrease, StandardCommands.VertSpaceIncrease);
            _actionToolTable.Add(this.buttonVSDecrease, StandardCommands.VertSpaceDecrease);
            _actionToolTable.Add(this.buttonVSRemove, StandardCommands.VertSpaceConcatenate);
            _actionToolTable.Add(this.buttonHorizontally, StandardCommands.CenterHorizontally);
            _actionToolTable.Add(this.buttonVertically, StandardCommands.CenterVertically);
            _actionToolTable.Add(this.buttonSendToBack, StandardCommands.SendToBack);
            _actionToolTable.Add(this.buttonBringToFront, StandardCommands.BringToFront);
            // The tab order box raises CheckStateChanged on every toggle, so each change invokes
            // this command once and then refreshes which tools are enabled.
            _actionToolTable.Add(this.buttonTabOrder, StandardCommands.TabOrder);
            // The lock box maps to a method name rather than to the lock command, so that the new
            // lock state is also written into the root panel.
            _actionToolTable.Add(this.buttonLockControls, "OnLockControlsRequired");
            _actionToolTable.Add(this.buttonSelectAll, StandardCommands.SelectAll);
            _actionToolTable.Add(this.buttonFindNonVisible, "ExecuteFindNonVisibleComponents");

            // The host must exist and hold the properties command before it is attached, because
            // attaching adds its view and message filter.
            ActionPadPanelDesignerHost host = new ActionPadPanelDesignerHost();

            // Services are read from the new host before it is attached; if it offers no menu
            // command service, the properties command is not added.
            IMenuCommandService menuCmd = host.GetService(typeof(IMenuCommandService)) as IMenuCommandService;
            if (menuCmd != null)
            {
                // The command with this group and ID is raised by the designer to show properties;
                // registering it here replaces that command with a modal property grid for the
                // current selection.
                menuCmd.AddCommand(new System.ComponentModel.Design.MenuCommand(this.MenuCmd_ShowProperties, new System.ComponentModel.Design.CommandID(new Guid("5efc7975-14bc-11cf-9b2b-00aa00573819"), 235)));
            }

            // From here on the host's component, selection, lock and transaction events update
            // this control.
            this.AttachDesignerHost(host);

            // Buttons are set up once here for the empty designer; OnLoad repeats this after
            // localization.
            this.UpdateEnabledButtons();
        }

        /// <summary>
        /// Runs when the designer raises the properties command registered in the constructor; the
        /// modal dialog gets the host's selection at that moment and is disposed as soon as it
        /// closes.
        /// </summary>
        private void MenuCmd_ShowProperties(object sender, System.EventArgs args)
        {
            using (PropertyGridForm dialog = new PropertyGridForm(_designerHost.GetSelectedComponents()))
            {
                dialog.ShowDialog();
            }
        }

        /// <summary>
        /// Replaces any service already registered for the type, so calling this twice for the same
        /// type keeps only the last instance.
        /// </summary>
        public void RegisterService(Type serviceType, object serviceInstance)
        {
            // Removal comes first so that the add never meets an existing entry for the same type.
            _designerHost.ServiceContainer.RemoveService(serviceType);
            _designerHost.ServiceContainer.AddService(serviceType, serviceInstance);
        }

        public void Clear()
        {
            // Loading empty markup clears the designer, but unlike LoadFromXmlString on this
            // control it neither reattaches the view nor holds back PanelChanged.
            _designerHost.LoadFromXmlString(string.Empty);
        }

        /// <summary>
        /// Loads the standard template, a single empty panel, and leaves the selection as the load
        /// set it.
        /// </summary>
        public void CreatePanel()
        {
            this.LoadFromXmlString(PanelTemplates.StandardLayoutPanel, null);
        }

        /// <summary>
        /// After loading, all TableLayoutPanel components are selected so the user can edit them at
        /// once; with none present the selection is left as the load set it.
        /// </summary>
        public void CreatePanel(string template)
        {
            this.LoadFromXmlString(template, null);
            // With the TableLayoutPanel template this finds the one tableLayoutPanel1, so the user
            // starts with that table selected.
            List<IComponent> components = _designerHost.GetComponents(typeof(TableLayoutPanel));
            if (components.Count > 0)
            {
                _designerHost.SetSelectedComponents(components);
            }
        }

        /// <summary>
        /// Loads without a panel name; what a null name means is up to the host.
        /// </summary>
        public void LoadFromXmlString(string xmlString)
        {
            this.LoadFromXmlString(xmlString, null);
        }

        /// <summary>
        /// The panel name goes to the host unchanged. If the host load throws, the exception leaves
        /// after the finally block, and the view is not reattached nor the tools refreshed.
        /// </summary>
        public void LoadFromXmlString(string xmlString, string panelName)
        {
            // PanelChanged is held back during loading so that the component added and changed
            // events raised while the markup is built do not reach listeners as user edits; it is
            // turned back on only after the view and buttons are updated.
            _propagatePanelChangedEvent = false;
            try
            {
                _designerHost.LoadFromXmlString(xmlString, panelName);

                // A root that is not a Control throws an InvalidCastException here instead of skipping
                // the view attach.
                Control rootCtrl = (Control)_designerHost.RootComponent;
                // When the load leaves no root component the view is not attached, but the lock
                // button and tools are still refreshed.
                if (rootCtrl != null)
                {
                    // The view is added to the host panel again on every load.
                    this.AttachDesignerView(this.panelDesignerHostView, _designerHost.GetView(), rootCtrl);
                }

                // Syncs the lock box to the host's lock state without toggling it.
                this.UpdateLockControlsButton(_designerHost.IsLocked());
                this.UpdateEnabledButtons();
            }
            finally
            {
                // Runs even when the load throws, so a failed load never leaves PanelChanged
                // switched off.
                _propagatePanelChangedEvent = true;
            }
        }

        /// <summary>
        /// Docks the host's view into a parent panel and routes its keys to View_KeyDown. All three
        /// arguments must be non-null; a null one throws ArgumentNullException before anything is
        /// changed.
        /// </summary>
        private void AttachDesignerView(Control designerViewParent, Control designerView, Control rootCtrl)
        {
            if (designerViewParent == null)
            {
                throw new ArgumentNullException("designerViewParent");
            }

            if (designerView == null)
            {
                throw new ArgumentNullException("designerView");
            }

            if (rootCtrl == null)
            {
                throw new ArgumentNullException("rootCtrl");
            }

            if (designerView != null)
            {
                // The root control's anchor is forced to top-left while the view is docked and
                // added, then restored, so that the resize caused by docking does not stretch or
                // move the root panel.
                AnchorStyles rootCtrlAnchor = rootCtrl.Anchor;
                rootCtrl.Anchor = AnchorStyles.Top | AnchorStyles.Left;
                // Removing before adding keeps a single KeyDown subscription although the same
                // view is attached again on every load, so a key press is never handled twice.
                designerView.KeyDown -= new KeyEventHandler(this.View_KeyDown);
                designerView.KeyDown += new KeyEventHandler(this.View_KeyDown);
                // Lets items be dragged and dropped onto the design view.
                designerView.AllowDrop = true;
                designerView.Dock = DockStyle.Fill;
                designerViewParent.Controls.Add(designerView);
                rootCtrl.Anchor = rootCtrlAnchor;
            }
        }

        /// <summary>
        /// Gives the current markup through a ref parameter; the value passed in is ignored.
        /// </summary>
        public void SaveToXmlString(ref string xmlString)
        {
            xmlString = _designerHost.XmlString;
        }

        /// <summary>
        /// Returns the same markup as SaveToXmlString. The two attributes hide it from the property
        /// grid and keep the Windows Forms designer from writing it into a form's generated code.
        /// </summary>
        [Obsolete("From V02.00.00: use method 'SaveToXmlString()' instead!")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public string XmlString
        {
            get
            {
                return _designerHost.XmlString;
            }
        }

        /// <summary>
        /// Null when nothing is loaded or the root component is not a Control.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Control CurrentPanel
        {
            get
            {
                return _designerHost.RootComponent as Control;
            }
        }

        /// <summary>
        /// An empty string rather than null when no panel is loaded.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public string CurrentPanelName
        {
            get
            {
                string name = string.Empty;
                Control panel = _designerHost.RootComponent as Control;
                if (panel != null)
                {
                    name = panel.Name;
                }

                return name;
            }
        }

        /// <summary>
        /// Renames the root panel and tells the host, so that the component list and the markup
        /// follow the new name. Throws when no panel is loaded.
        /// </summary>
        public void RenamePanel(string newPanelName)
        {
            Control panel = _designerHost.RootComponent as Control;
            if (panel == null)
            {
                throw new ApplicationException("no panel loaded!");
            }

            string oldPanelName = panel.Name;
            // The control takes the new name before the host is told, and the host receives both
            // the old and the new name.
            panel.Name = newPanelName;
            _designerHost.OnComponentRename(panel, oldPanelName, newPanelName);
        }

        /// <summary>
        /// The managed teardown runs only when disposing is true; the base class is called in every
        /// case.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Handlers and the message filter are removed before the host is disposed, so that no
            // event or message reaches a host that is being torn down.
            if (disposing)
            {
                // Unhooked first so that the parent form, which can outlive this control, holds no
                // handler into it.
                if (_activatedForm != null)
                {
                    _activatedForm.Activated -= new EventHandler(this.ParentForm_Activated);
                    _activatedForm = null;
                }

                if (_designerHost != null)
                {
                    if (_messageFilter != null)
                    {
                        Application.RemoveMessageFilter(_messageFilter);
                        _messageFilter = null;
                    }

                    // These seven removals mirror the additions in AttachDesignerHost; an event
                    // hooked there must also be unhooked here and in the replacement branch of
                    // AttachDesignerHost.
                    _designerHost.ComponentAdded -= new ComponentEventHandler(this.DesignerHost_ComponentAdded);
                    _designerHost.ComponentRemoved -= new ComponentEventHandler(this.DesignerHost_ComponentRemoved);
                    _designerHost.ComponentChanged -= new ComponentChangedEventHandler(this.DesignerHost_ComponentChanged);
                    _designerHost.ComponentRename -= new ComponentRenameEventHandler(this.DesignerHost_ComponentRenamed);
                    _designerHost.LockChanged -= new EventHandler(this.DesignerHost_LockChanged);
                    _designerHost.SelectionsChanged -= new EventHandler(this.DesignerHost_SelectionChanged);
                    _designerHost.TransactionClosed -= new DesignerTransactionCloseEventHandler(this.DesignerHost_TransactionClosed);

                    if (_designerHost.GetView() != null)
                    {
                        _designerHost.GetView().KeyDown -= new KeyEventHandler(this.View_KeyDown);
                    }

                    // Setting the field to null afterwards lets UpdateEnabledButtons, which checks
                    // for a null host, still run without touching the disposed host.
                    _designerHost.Dispose();
                    _designerHost = null;
                }

                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Swaps in a new designer host: the old one is unhooked and disposed, and the view panel
        /// is emptied before the new host's view, message filter and events are attached.
        /// </summary>
        private void AttachDesignerHost(ActionPadPanelDesignerHost designerHost)
        {
            if (designerHost == null)
            {
                throw new ArgumentNullException("designerHost", "designer host must not be null.");
            }

            // The previous host is torn down with the same steps as in Dispose.
            if (_designerHost != null)
            {
                // The message filter is removed before the old host goes, since it holds a
                // reference to that host.
                Application.RemoveMessageFilter(_messageFilter);
                _messageFilter = null;

                _designerHost.ComponentAdded -= new ComponentEventHandler(this.DesignerHost_ComponentAdded);
                _designerHost.ComponentRemoved -= new ComponentEventHandler(this.DesignerHost_ComponentRemoved);
                _designerHost.ComponentChanged -= new ComponentChangedEventHandler(this.DesignerHost_ComponentChanged);
                _designerHost.ComponentRename -= new ComponentRenameEventHandler(this.DesignerHost_ComponentRenamed);
                _designerHost.LockChanged -= new EventHandler(this.DesignerHost_LockChanged);
                _designerHost.SelectionsChanged -= new EventHandler(this.DesignerHost_SelectionChanged);
                _designerHost.TransactionClosed -= new DesignerTransactionCloseEventHandler(this.DesignerHost_TransactionClosed);

                if (_designerHost.GetView() != null)
                {
                    _designerHost.GetView().KeyDown -= new KeyEventHandler(this.View_KeyDown);
                }

                _designerHost.Dispose();
                _designerHost = null;
            }

            // Clearing the panel drops the previous host's view before the new one is added, so
            // only one view is ever docked in it.
            this.panelDesignerHostView.Controls.Clear();

            _designerHost = designerHost;
            if (_designerHost != null)
            {
                // A fresh filter is created for the new host and registered for the application,
                // so exactly one filter of this control is registered while a host is attached.
                _messageFilter = new MessageFilter(_designerHost);
                Application.AddMessageFilter(_messageFilter);

                // The seven handlers hooked here keep the combo box, lock box and tool states in
                // step and raise PanelChanged; each is unhooked again on replacement and in
                // Dispose.
                _designerHost.ComponentAdded += new ComponentEventHandler(this.DesignerHost_ComponentAdded);
                _designerHost.ComponentRemoved += new ComponentEventHandler(this.DesignerHost_ComponentRemoved);
                _designerHost.ComponentChanged += new ComponentChangedEventHandler(this.DesignerHost_ComponentChanged);
                _designerHost.ComponentRename += new ComponentRenameEventHandler(this.DesignerHost_ComponentRenamed);
                _designerHost.LockChanged += new EventHandler(this.DesignerHost_LockChanged);
                _designerHost.SelectionsChanged += new EventHandler(this.DesignerHost_SelectionChanged);
                _designerHost.TransactionClosed += new DesignerTransactionCloseEventHandler(this.DesignerHost_TransactionClosed);

                // A host without a view is accepted; it still raises events, but nothing is shown
                // in panelDesignerHostView.
                if (_designerHost.GetView() != null)
                {
                    _designerHost.GetView().Dock = DockStyle.Fill;
                    _designerHost.GetView().KeyDown += new KeyEventHandler(this.View_KeyDown);
                    this.panelDesignerHostView.Controls.Add(_designerHost.GetView());
                }
            }
        }

        /// <summary>
        /// Each closed designer transaction, such as a move or resize, counts as one panel change.
        /// </summary>
        private void DesignerHost_TransactionClosed(object sender, DesignerTransactionCloseEventArgs e)
        {
            this.OnPanelChanged(EventArgs.Empty);
        }

        /// <summary>
        /// Runs for the Open toolbar button. It goes through the property editor provider service
        /// rather than the properties menu command, and does nothing when that service or the
        /// selection service is missing.
        /// </summary>
        private void ExecuteEditProperties()
        {
            ISelectionService selectionService = _designerHost.GetService(typeof(ISelectionService)) as ISelectionService;
            IPropertyEditorProviderService propertyEditorProviderService = _designerHost.GetService(typeof(IPropertyEditorProviderService)) as IPropertyEditorProviderService;
            if (selectionService != null && propertyEditorProviderService != null)
            {
                ICollection components = selectionService.GetSelectedComponents();
                propertyEditorProviderService.ShowProperties(components);
            }
        }

        /// <summary>
        /// The add tool keeps the size picked last in the drop-down menu; PredefinedSize is removed
        /// and added again so that the toolbox item never holds two values.
        /// </summary>
        private void ExecuteAddActionButton()
        {
            // A new toolbox item is built on every add, so a size from an earlier add never
            // carries over.
            ActionButtonToolboxItem toolboxItem = new ActionButtonToolboxItem();
            if (toolboxItem.Properties.Contains("PredefinedSize"))
            {
                toolboxItem.Properties.Remove("PredefinedSize");
            }

            // Exactly one size item is checked, because UpdateMenuItems is called only with the
            // Normal item from the constructor or with a clicked size item, so one of these
            // branches runs.
            if (this.menuItemAddActionButtonNormal.Checked)
            {
                toolboxItem.Properties.Add("PredefinedSize", ActionButton.SizeType.Normal);
            }
            else if (this.menuItemAddActionButtonLarge.Checked)
            {
                toolboxItem.Properties.Add("PredefinedSize", ActionButton.SizeType.Large);
            }
            else if (this.menuItemAddActionButtonBroad.Checked)
            {
                toolboxItem.Properties.Add("PredefinedSize", ActionButton.SizeType.Broad);
            }

            // The host creates the control from the item, with PredefinedSize among its
            // properties.
            _designerHost.AddNewControl(toolboxItem);
        }

        /// <summary>
        /// Runs through reflection from the table entry for buttonFindNonVisible; ActionTool_Click
        /// finds it by this exact name, so renaming it needs the same change in the constructor's
        /// table.
        /// </summary>
        private void ExecuteFindNonVisibleComponents()
        {
            _designerHost.FindNonVisibleComponents();
        }

        /// <summary>
        /// Cut serializes the selected buttons and then runs the designer's delete command. If
        /// nothing is selected the clipboard is cleared and paste is disabled. The delete still
        /// runs whether or not the serialization service exists.
        /// </summary>
        private void ExecuteCutToClipboard()
        {
            // Resetting the counter makes the first paste after this cut land at (10,10).
            _pasteCounter = 0;
            IDesignerSerializationService serializer = _designerHost.GetService(typeof(IDesignerSerializationService)) as IDesignerSerializationService;
            if (serializer != null)
            {
                // Only action buttons are put on the clipboard; other selected components such as
                // table panels are not copied.
                ArrayList buttonCollection = _designerHost.SelectedButtons;
                if (buttonCollection.Count > 0)
                {
                    // The stream is stored under Constants.ClipboardId, a format name of this
                    // control, which ExecutePasteFromClipboard looks for.
                    MemoryStream data = serializer.Serialize(buttonCollection) as MemoryStream;
                    Clipboard.SetData(Constants.ClipboardId, data);

                    this.toolBarButtonPaste.Enabled = true;
                }
                else
                {
                    // With no buttons selected the old clipboard content is dropped, so a later
                    // paste has nothing to insert.
                    Clipboard.Clear();
                    this.toolBarButtonPaste.Enabled = false;
                }
            }

            // Delete comes after serialization, so the buttons are on the clipboard before the
            // host removes them.
            _designerHost.GlobalInvoke(StandardCommands.Delete);
        }

        /// <summary>
        /// Same as cut without the delete: resets the paste offset and puts the selected buttons on
        /// the clipboard under this control's own format ID.
        /// </summary>
        private void ExecuteCopyToClipboard()
        {
            _pasteCounter = 0;
            IDesignerSerializationService serializer = _designerHost.GetService(typeof(IDesignerSerializationService)) as IDesignerSerializationService;
            if (serializer != null)
            {
                ArrayList buttonCollection = _designerHost.SelectedButtons;
                if (buttonCollection.Count > 0)
                {
                    MemoryStream data = serializer.Serialize(buttonCollection) as MemoryStream;
                    Clipboard.SetData(Constants.ClipboardId, data);

                    this.toolBarButtonPaste.Enabled = true;
                }
                else
                {
                    Clipboard.Clear();
                    this.toolBarButtonPaste.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Adds the buttons stored by the last copy or cut. Nothing happens when the serialization
        /// service is missing, the clipboard holds no data in this control's format, or that data
        /// comes back null.
        /// </summary>
        private void ExecutePasteFromClipboard()
        {
            IDesignerSerializationService serializer = _designerHost.GetService(typeof(IDesignerSerializationService)) as IDesignerSerializationService;
            if (serializer != null)
            {
                // Only data stored under this control's format ID is pasted; other clipboard
                // content is ignored.
                if (Clipboard.ContainsData(Constants.ClipboardId))
                {
                    MemoryStream data = (MemoryStream)Clipboard.GetData(Constants.ClipboardId);
                    if (data != null)
                    {
                        // The deserialized collection goes to the host as it is, together with the
                        // offset.
                        ArrayList toolContainerCollection = (ArrayList)serializer.Deserialize(data);

                        // Each successive paste since the last copy, cut or component removal
                        // shifts the pasted controls further, so repeated pastes do not stack
                        // exactly on top of each other: the first paste lands at (10,10), the
                        // second at (20,20), the third at (30,30).
                        int offset = ++_pasteCounter * 10;
                        _designerHost.AddControls(toolContainerCollection, new Point(offset, offset));
                    }
                }
            }
        }

        /// <summary>
        /// Toggles the designer's lock and writes the resulting state into the ActionPadPanel root
        /// so that it is saved with the markup.
        /// </summary>
        private void OnLockControlsRequired()
        {
            // The lock command runs first, so IsLocked below reads the state after the toggle.
            _designerHost.GlobalInvoke(StandardCommands.LockControls);
            ActionPadPanel panel = _designerHost.RootComponent as ActionPadPanel;
            // If the root is not an ActionPadPanel the lock still toggles, but nothing is written
            // into a panel and PanelChanged is not raised here.
            if (panel != null)
            {
                bool locked = _designerHost.IsLocked();
                panel.Locked = locked;
                this.OnPanelChanged(EventArgs.Empty);
            }
        }

        /// <summary>
        /// Shows the given lock state on the lock box, with the matching lock image.
        /// </summary>
        private void UpdateLockControlsButton(bool locked)
        {
            // The handler is detached while Checked is set in code so that syncing the button to
            // the host's lock state does not fire ActionTool_Click and toggle the lock again.
            this.buttonLockControls.CheckedChanged -= new EventHandler(this.ActionTool_Click);
            this.buttonLockControls.Checked = locked;
            this.buttonLockControls.Image = locked ? Constants.LockedImage : Constants.UnlockedImage;
            this.buttonLockControls.CheckedChanged += new EventHandler(this.ActionTool_Click);
        }

        /// <summary>
        /// Works out which tools apply to the current state. Tab order mode turns off nearly every
        /// editing tool. Locking turns off the tools that move or size controls. Aligning, sizing
        /// and spacing need at least two selected buttons, while centering needs only one.
        /// </summary>
        private void UpdateEnabledButtons()
        {
            // The null checks let this run before a host is attached or after it is disposed.
            int componentsCount = _designerHost != null && _designerHost.Components != null ? _designerHost.Components.Count : 0;
            int buttonsCount = _designerHost != null && _designerHost.SelectedButtons != null ? _designerHost.SelectedButtons.Count : 0;

            // The combo box is usable as soon as the host has any component.
            this.cmbSelectedComponents.Enabled = componentsCount > 0;
            // Adding needs a loaded root and an unlocked designer.
            this.toolBarButtonAdd.Enabled = _designerHost != null && _designerHost.RootComponent != null && _designerHost.IsLocked() == false;

            // Tab order and finding non-visible components need at least two components: with one
            // component both are off, with two they are on.
            bool enabled = componentsCount > 1;
            this.buttonTabOrder.Enabled = enabled;
            this.buttonFindNonVisible.Enabled = enabled;

            // The lock box is available whenever there is a component, except in tab order mode.
            enabled = componentsCount > 0 && this.buttonTabOrder.Checked == false;
            this.buttonLockControls.Enabled = enabled;

            // The properties button also works when only panels are selected; cut, copy, delete
            // and z-order need buttons.
            enabled = this.buttonTabOrder.Checked == false && (buttonsCount > 0 || (_designerHost != null && _designerHost.SelectedPanels != null && _designerHost.SelectedPanels.Count > 0));
            this.toolBarButtonOpen.Enabled = enabled;

            enabled = this.buttonTabOrder.Checked == false && buttonsCount > 0;
            this.toolBarButtonCut.Enabled = enabled;
            this.toolBarButtonCopy.Enabled = enabled;
            this.toolBarButtonDelete.Enabled = enabled;
            this.buttonBringToFront.Enabled = enabled;
            this.buttonSendToBack.Enabled = enabled;

            // Centering works on a single button, so one selected button is enough, but not while
            // locked or in tab order mode.
            enabled = this.buttonTabOrder.Checked == false && this.buttonLockControls.Checked == false && buttonsCount > 0;
            this.buttonHorizontally.Enabled = enabled;
            this.buttonVertically.Enabled = enabled;

            // Example: with one selected button the centering tools are on and these are off;
            // select a second button and these turn on too, unless the designer is locked or in
            // tab order mode.
            enabled = this.buttonTabOrder.Checked == false && this.buttonLockControls.Checked == false && buttonsCount > 1;
            this.buttonLefts.Enabled = enabled;
            this.buttonCenters.Enabled = enabled;
            this.buttonRights.Enabled = enabled;
            this.buttonTops.Enabled = enabled;
            this.buttonMiddles.Enabled = enabled;
            this.buttonBottoms.Enabled = enabled;
            this.buttonWidth.Enabled = enabled;
            this.buttonHeight.Enabled = enabled;
            this.buttonBoth.Enabled = enabled;
            this.buttonHSEqual.Enabled = enabled;
            this.buttonHSIncrease.Enabled = enabled;
            this.buttonHSDecrease.Enabled = enabled;
            this.buttonHSRemove.Enabled = enabled;
            this.buttonVSEqual.Enabled = enabled;
            this.buttonVSIncrease.Enabled = enabled;
            this.buttonVSDecrease.Enabled = enabled;
            this.buttonVSRemove.Enabled = enabled;

            // Select All does not depend on the lock, only on having two or more components
            // outside tab order mode.
            this.buttonSelectAll.Enabled = componentsCount > 1 && this.buttonTabOrder.Checked == false;
        }

        ///////////////////
        // toolbars
        //

        private void ToolBarRight_ButtonClick(object sender, ToolBarButtonClickEventArgs args)
        {
            // special handling for some tools

            if (args.Button == this.toolBarButtonOpen)
            {
                this.ExecuteEditProperties();
            }
            else if (args.Button == this.toolBarButtonAdd)
            {
                // Clicking the face of the add button adds with the last picked size; the arrow of
                // this drop-down button opens menuAddActionButton instead.
                this.ExecuteAddActionButton();
            }
            else if (args.Button == this.toolBarButtonCopy)
            {
                this.ExecuteCopyToClipboard();
            }
            else if (args.Button == this.toolBarButtonPaste)
            {
                this.ExecutePasteFromClipboard();
            }
            else if (args.Button == this.toolBarButtonCut)
            {
                this.ExecuteCutToClipboard();
            }
            else
            {
                // handle all other tbar buttons
                this.ActionTool_Click(args.Button, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Shared handler for every side tool and for the remaining toolbar buttons. The sender is
        /// the key into _actionToolTable: a CommandID entry is invoked through the host, a string
        /// entry calls the named method, and a sender with no entry does nothing.
        /// </summary>
        private void ActionTool_Click(object sender, EventArgs args)
        {
            if (_actionToolTable[sender] is CommandID)
            {
                // GlobalInvoke returns a flag that only the Cut and Copy branch below reads.
                bool enabled = _designerHost.GlobalInvoke(_actionToolTable[sender] as CommandID);
                // Cut and Copy have no entries in the table, so this branch runs only if they are
                // added to it.
                if (_actionToolTable[sender] == StandardCommands.Cut || _actionToolTable[sender] == StandardCommands.Copy)
                {
                    this.toolBarButtonPaste.Enabled = enabled;
                }
                else if (_actionToolTable[sender] == StandardCommands.TabOrder)
                {
                    this.UpdateEnabledButtons();
                }
                else if (_actionToolTable[sender] == StandardCommands.LockControls)
                {
                    // The lock box is mapped to a method name, not to this command, so this branch
                    // does not run for it.
                    this.UpdateEnabledButtons();
                }
            }
            else if (_actionToolTable[sender] is string)
            {
                // String entries in the action table name a parameterless non-public instance
                // method declared on this exact type; renaming such a method or moving it to a
                // base class makes the lookup return null and the button silently does nothing.
                MethodInfo method = this.GetType().GetMethod(_actionToolTable[sender] as string, BindingFlags.DeclaredOnly | BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.InvokeMethod);
                if (method != null)
                {
                    // Exceptions thrown by the invoked method reach the caller wrapped in a
                    // TargetInvocationException.
                    method.Invoke(this, null);
                }
            }
        }

        //
        // add
        //

        private void MenuItemAddActionButton_Click(object sender, EventArgs args)
        {
            // A sender that is not a MenuItem leaves the checked size as it is, and the add still
            // runs.
            if (sender is MenuItem)
            {
                this.UpdateMenuItems(sender as MenuItem);
            }
            this.ExecuteAddActionButton();
        }

        private void MenuItemAddTableLayoutPanel_Click(object sender, EventArgs args)
        {
            // Every add reuses the one item built in the Constants static constructor.
            ToolboxItem toolboxItem = Constants.TableLayoutPanelToolboxItem;
            _designerHost.AddNewControl(toolboxItem);
        }

        /// <summary>
        /// Makes the menu behave like radio buttons: every item under the same parent, separators
        /// included, is unchecked and then the chosen item is checked. The add button's tooltip
        /// then names the chosen size.
        /// </summary>
        private void UpdateMenuItems(MenuItem itemToCheck)
        {
            // The parent is menuAddActionButton, so the table layout item is unchecked here as
            // well.
            foreach (MenuItem menu in itemToCheck.Parent.MenuItems)
            {
                menu.Checked = false;
            }
            itemToCheck.Checked = true;

            string toolTip = Localization.GetText(Properties.Resources.DesignerCommand_AddControl, "ActionPadPanelDesigner_DesignerCommand_AddControl");
            // Example: if the text found for the key is T and the picked item's text is L, the
            // tooltip reads "T L (+)", where (+) stands for the plus key handled in View_KeyDown.
            this.toolBarButtonAdd.ToolTipText = toolTip + " " + itemToCheck.Text + " (+)";
        }

        /// <summary>
        /// Keyboard shortcuts on the design view: the plus key adds a button, and Ctrl with C, V or
        /// X copies, pastes or cuts; other keys pass through unhandled.
        /// </summary>
        private void View_KeyDown(object sender, KeyEventArgs args)
        {
            // Plus adds a button with the current size, and SuppressKeyPress stops the key from
            // also reaching the selected control as a character.
            if (args.KeyCode == Keys.Add || args.KeyCode == Keys.Oemplus)
            {
                this.ExecuteAddActionButton();
                args.Handled = true;
                args.SuppressKeyPress = true;
            }
            else if (args.KeyCode == Keys.C && args.Control)
            {
                this.ExecuteCopyToClipboard();
                args.Handled = true;
            }
            else if (args.KeyCode == Keys.V && args.Control)
            {
                this.ExecutePasteFromClipboard();
                args.Handled = true;
            }
            else if (args.KeyCode == Keys.X && args.Control)
            {
                this.ExecuteCutToClipboard();
                args.Handled = true;
            }
        }

        ///////////////////
        // designer events
        //

        private void DesignerHost_ComponentChanged(object sender, ComponentChangedEventArgs e)
        {
            // A changed property can change which tools apply, so the tools are refreshed before
            // listeners hear of the change.
            this.UpdateEnabledButtons();
            this.OnPanelChanged(EventArgs.Empty);
        }

        private void DesignerHost_ComponentAdded(object sender, ComponentEventArgs args)
        {
            // Added components must be Controls, because the cast throws on anything else. New
            // components are appended, while removals and renames rebuild the whole list.
            string displayText = this.CreateCmbSelectedComponentsDisplayText((Control)args.Component);
            this.cmbSelectedComponents.Items.Add(displayText);

            this.UpdateEnabledButtons();

            // The paste button follows the clipboard's actual content, not what this control last
            // copied.
            this.toolBarButtonPaste.Enabled = Clipboard.ContainsData(Constants.ClipboardId);
            // required to update the paste button that depends on the content of the clipboard and will not be receiving activated events from the clipboard
            if (_activatedForm == null)
            {
                // ParentForm is the form holding this control when the first component is added;
                // that form keeps the handler until the component count drops to zero.
                _activatedForm = this.ParentForm;
                _activatedForm.Activated += new EventHandler(this.ParentForm_Activated);
            }

            this.OnPanelChanged(EventArgs.Empty);
        }

        /// <summary>
        /// Another program may have changed the clipboard while the form was inactive, so the paste
        /// button is rechecked on every activation.
        /// </summary>
        private void ParentForm_Activated(object sender, EventArgs e)
        {
            this.toolBarButtonPaste.Enabled = Clipboard.ContainsData(Constants.ClipboardId);
        }

        private void DesignerHost_ComponentRemoved(object sender, ComponentEventArgs args)
        {
            // The list is rebuilt from the host's remaining components rather than searched for
            // the removed entry.
            this.UpdateCmbSelectedComponentsItems(_designerHost.Components);
            this.UpdateEnabledButtons();

            // The attachment made in DesignerHost_ComponentAdded is dropped once no components remain.
            if (_activatedForm != null && _designerHost.Components.Count == 0)
            {
                _activatedForm.Activated -= new EventHandler(this.ParentForm_Activated);
                _activatedForm = null;
            }

            // Removing a component restarts the paste offset sequence at 10.
            _pasteCounter = 0;

            this.OnPanelChanged(EventArgs.Empty);
        }

        private void DesignerHost_ComponentRenamed(object sender, ComponentRenameEventArgs args)
        {
            // The name is part of each display text, so the list is rebuilt and the shown
            // selection text is written again.
            this.UpdateCmbSelectedComponentsItems(_designerHost.Components);
            this.UpdateCmbSelectedComponentsDisplayText();

            this.OnPanelChanged(EventArgs.Empty);
        }

        private void DesignerHost_SelectionChanged(object sender, EventArgs args)
        {
            // Selection changes only refresh the display and tools; they do not raise
            // PanelChanged.
            this.UpdateCmbSelectedComponentsDisplayText();
            this.UpdateEnabledButtons();
        }

        private void DesignerHost_LockChanged(object sender, EventArgs e)
        {
            // The lock box follows the host's state first, then the tools that depend on the lock
            // are refreshed.
            this.UpdateLockControlsButton(_designerHost.IsLocked());
            this.UpdateEnabledButtons();
            this.OnPanelChanged(EventArgs.Empty);
        }

        /// <summary>
        /// Raised for added, removed, changed and renamed components, for lock changes, for closed
        /// transactions and after the lock box writes into the panel, but never while
        /// LoadFromXmlString is running.
        /// </summary>
        public event EventHandler PanelChanged;
        /// <summary>
        /// An override that does not call this base method stops PanelChanged from being raised.
        /// </summary>
        protected virtual void OnPanelChanged(EventArgs args)
        {
            // Listeners are notified only outside a load and only when someone is subscribed.
            if (_propagatePanelChangedEvent && this.PanelChanged != null)
            {
                this.PanelChanged(this, args);
            }
        }

        ///////////////////
        // view events
        //

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            // The right-hand toolbar is kept as tall as the designer view beside it.
            this.toolBarRight.Height = this.panelDesignerHostView.Height;
        }

        protected override void OnPaint(PaintEventArgs args)
        {
            base.OnPaint(args);

            // Example: at 200 by 100 the corners are (0,2), (0,97), (2,99), (197,99), (199,97),
            // (199,2), (197,0) and (2,0), and the last point repeats the first to close the
            // outline.
            if (args != null && args.Graphics != null)
            {
                // Draws a one-pixel border with its corners cut off by two pixels, inside the
                // client area.
                args.Graphics.DrawPolygon(ControlsHelper.BorderPen, new Point[]
                {
                    new Point(0, 2), new Point(0, this.Height - 3), new Point(2, this.Height - 1), new Point(this.Width - 3, this.Height - 1),
                    new Point(this.Width - 1, this.Height - 3), new Point(this.Width - 1, 2), new Point(this.Width - 3, 0), new Point(2, 0), new Point(0, 2)
                });
            }
        }

        /// <summary>
        /// Runs when the user picks an entry. The text is parsed back into a control by name, and
        /// that control becomes the only selection; an index of -1 or a name with no matching
        /// control changes nothing.
        /// </summary>
        private void CmbSelectedComponents_SelectedIndexChanged(object sender, EventArgs args)
        {
            int index = this.cmbSelectedComponents.SelectedIndex;
            if (index >= 0)
            {
                string displayText = (string)this.cmbSelectedComponents.Items[index];
                Control ctrl = this.ParseCmbSelectedComponentsDisplayText(_designerHost, displayText);
                if (ctrl != null)
                {
                    _designerHost.SetSelectedComponents(new IComponent[1] { ctrl });
                }
            }
        }

        /// <summary>
        /// Clears and refills the list in the order of the given collection, skipping components
        /// that are not Controls.
        /// </summary>
        private void UpdateCmbSelectedComponentsItems(ComponentCollection components)
        {
            this.cmbSelectedComponents.Items.Clear();
            foreach (IComponent component in components)
            {
                Control ctrl = component as Control;
                if (ctrl != null)
                {
                    this.cmbSelectedComponents.Items.Add(this.CreateCmbSelectedComponentsDisplayText(ctrl));
                }
            }
        }

        /// <summary>
        /// Shows the designer's primary selection as the combo box text; nothing changes when the
        /// host has no selection service.
        /// </summary>
        private void UpdateCmbSelectedComponentsDisplayText()
        {
            ISelectionService selectionService = _designerHost.GetService(typeof(ISelectionService)) as ISelectionService;
            if (selectionService != null)
            {
                // The index-changed handler is detached while the text is rewritten, so that
                // showing the current selection does not feed back into SetSelectedComponents and
                // reselect a single control.
                this.cmbSelectedComponents.SelectedIndexChanged -= new EventHandler(this.CmbSelectedComponents_SelectedIndexChanged);

                Control primarySelection = selectionService.PrimarySelection as Control;
                bool moreThanOneComponentSelected = selectionService.SelectionCount > 1;

                // Clearing SelectedItem first lets Text show the primary selection even when that
                // string is not among the items; with no primary selection the text becomes empty.
                this.cmbSelectedComponents.SelectedItem = null;
                this.cmbSelectedComponents.Text = this.CreateCmbSelectedComponentsDisplayText(primarySelection, moreThanOneComponentSelected);

                this.cmbSelectedComponents.SelectedIndexChanged += new EventHandler(this.CmbSelectedComponents_SelectedIndexChanged);
            }
        }

        private string CreateCmbSelectedComponentsDisplayText(Control control)
        {
            return this.CreateCmbSelectedComponentsDisplayText(control, false);
        }

        /// <summary>
        /// The multiple flag is ignored, so a multi-selection shows only the primary component.
        /// </summary>
        private string CreateCmbSelectedComponentsDisplayText(Control control, bool multiple)
        {
            string displayText = string.Empty;
            if (control != null)
            {
                // Example: a control named button1 whose type is ActionButton gives "button1 -
                // ActionButton"; a null control gives an empty string.
                StringBuilder sb = new StringBuilder();
                sb.Append(control.Name);
                sb.Append(" - ");
                sb.Append(control.GetType().Name);

                displayText = sb.ToString();
            }

            return displayText;
        }

        /// <summary>
        /// Takes the component name as the text before the first space of a "Name - Type" entry and
        /// returns the first Control with exactly that name (ordinal, case-sensitive), or null if
        /// none is found.
        /// </summary>
        private Control ParseCmbSelectedComponentsDisplayText(DesignerHost host, string displayText)
        {
            Control component = null;

            if (string.IsNullOrEmpty(displayText) == false)
            {
                // Leading spaces are dropped so that the first part is the name even if the text
                // starts with spaces.
                displayText = displayText.TrimStart(new char[] { ' ' });
                string[] parts = displayText.Split(new char[] { ' ' });
                if (parts.Length > 0)
                {
                    // Example: "button1 - ActionButton" splits into "button1", "-" and
                    // "ActionButton", so the name looked for is "button1".
                    string name = parts[0];
                    foreach (IComponent component1 in host.Components)
                    {
                        Control control = component1 as Control;
                        // The two-argument string.Compare compares by the current culture and is
                        // case-sensitive; a result of 0 means the names match.
                        if (control != null && string.Compare(control.Name, name) == 0)
                        {
                            component = control;
                            break;
                        }
                    }
                }
            }

            return component;
        }

        /// <summary>
        /// Localizes the texts and resyncs the lock box and tools when the control is loaded into
        /// its form.
        /// </summary>
        protected override void OnLoad(EventArgs args)
        {
            base.OnLoad(args);

            // OnLoad can run after disposal has begun; the host is null by then, so this returns
            // early.
            if (this.Disposing || this.IsDisposed)
            {
                return;
            }

            // Localization runs first so that the texts and tooltips are translated before the
            // control is shown.
            this.Localize();
            this.UpdateLockControlsButton(_designerHost.IsLocked());
            this.UpdateEnabledButtons();
        }

        /// <summary>
        /// Each text found in the resources is used as the fallback, and the key picks the
        /// localized replacement.
        /// </summary>
        private void Localize()
        {
            this.lblMiscellaneous.Text = Localization.GetText(this.lblMiscellaneous.Text, "ActionPadPanelDesigner_LabelMiscellaneous_Text");
            this.lblSizingAligment.Text = Localization.GetText(this.lblSizingAligment.Text, "ActionPadPanelDesigner_LabelSizingAlignment_Text");
            this.lblSpacing.Text = Localization.GetText(this.lblSpacing.Text, "ActionPadPanelDesigner_LabelSpacing_Text");

            // The fallback here is the add tooltip UpdateMenuItems built in the constructor, so
            // the size name stays in it only if this key has no localized text; the next size pick
            // rebuilds it.
            this.toolBarButtonAdd.ToolTipText = Localization.GetText(this.toolBarButtonAdd.ToolTipText, "ActionPadPanelDesigner_ToolBarButtonAdd_ToolTip");
            this.toolBarButtonCopy.ToolTipText = Localization.GetText(this.toolBarButtonCopy.ToolTipText, "ActionPadPanelDesigner_ToolBarButtonCopy_ToolTip");
            this.toolBarButtonCut.ToolTipText = Localization.GetText(this.toolBarButtonCut.ToolTipText, "ActionPadPanelDesigner_ToolBarButtonCut_ToolTip");
            this.toolBarButtonDelete.ToolTipText = Localization.GetText(this.toolBarButtonDelete.ToolTipText, "ActionPadPanelDesigner_ToolBarButtonDelete_ToolTip");
            this.toolBarButtonOpen.ToolTipText = Localization.GetText(this.toolBarButtonOpen.ToolTipText, "ActionPadPanelDesigner_ToolBarButtonOpen_ToolTip");
            this.toolBarButtonPaste.ToolTipText = Localization.GetText(this.toolBarButtonPaste.ToolTipText, "ActionPadPanelDesigner_ToolBarButtonPaste_ToolTip");

            // The size items are renamed after the add tooltip was built, so a changed item text
            // reaches that tooltip only with the next size pick.
            this.menuItemAddActionButtonBroad.Text = Localization.GetText(this.menuItemAddActionButtonBroad.Text, "ActionPadPanelDesigner_MenuItemAddActionButtonBroad_Text");
            this.menuItemAddActionButtonLarge.Text = Localization.GetText(this.menuItemAddActionButtonLarge.Text, "ActionPadPanelDesigner_MenuItemAddActionButtonLarge_Text");
            this.menuItemAddActionButtonNormal.Text = Localization.GetText(this.menuItemAddActionButtonNormal.Text, "ActionPadPanelDesigner_MenuItemAddActionButtonNormal_Text");
            this.menuItemAddTableLayoutPanel.Text = Localization.GetText(this.menuItemAddTableLayoutPanel.Text, "ActionPadPanelDesigner_MenuItemAddTableLayoutPanel_Text");

            // Each current tooltip, read back from the ToolTip component where InitializeComponent
            // put the resource text, is the fallback for its key.
            this.toolTip.SetToolTip(this.buttonBoth, Localization.GetText(this.toolTip.GetToolTip(this.buttonBoth), "ActionPadPanelDesigner_ButtonBoth_ToolTip"));
            this.toolTip.SetToolTip(this.buttonBottoms, Localization.GetText(this.toolTip.GetToolTip(this.buttonBottoms), "ActionPadPanelDesigner_ButtonBottoms_ToolTip"));
            this.toolTip.SetToolTip(this.buttonBringToFront, Localization.GetText(this.toolTip.GetToolTip(this.buttonBringToFront), "ActionPadPanelDesigner_ButtonBringToFront_ToolTip"));
            this.toolTip.SetToolTip(this.buttonCenters, Localization.GetText(this.toolTip.GetToolTip(this.buttonCenters), "ActionPadPanelDesigner_ButtonCenters_ToolTip"));
            this.toolTip.SetToolTip(this.buttonFindNonVisible, Localization.GetText(this.toolTip.GetToolTip(this.buttonFindNonVisible), "ActionPadPanelDesigner_ButtonFindNonVisible_ToolTip"));
            this.toolTip.SetToolTip(this.buttonHeight, Localization.GetText(this.toolTip.GetToolTip(this.buttonHeight), "ActionPadPanelDesigner_ButtonHeight_ToolTip"));
            this.toolTip.SetToolTip(this.buttonHorizontally, Localization.GetText(this.toolTip.GetToolTip(this.buttonHorizontally), "ActionPadPanelDesigner_ButtonHorizontally_ToolTip"));
            this.toolTip.SetToolTip(this.buttonHSDecrease, Localization.GetText(this.toolTip.GetToolTip(this.buttonHSDecrease), "ActionPadPanelDesigner_ButtonHSDecrease_ToolTip"));
            this.toolTip.SetToolTip(this.buttonHSEqual, Localization.GetText(this.toolTip.GetToolTip(this.buttonHSEqual), "ActionPadPanelDesigner_ButtonHSEqual_ToolTip"));
            this.toolTip.SetToolTip(this.buttonHSIncrease, Localization.GetText(this.toolTip.GetToolTip(this.buttonHSIncrease), "ActionPadPanelDesigner_ButtonHSIncrease_ToolTip"));
            this.toolTip.SetToolTip(this.buttonHSRemove, Localization.GetText(this.toolTip.GetToolTip(this.buttonHSRemove), "ActionPadPanelDesigner_ButtonHSRemove_ToolTip"));
            this.toolTip.SetToolTip(this.buttonLefts, Localization.GetText(this.toolTip.GetToolTip(this.buttonLefts), "ActionPadPanelDesigner_ButtonLefts_ToolTip"));
            this.toolTip.SetToolTip(this.buttonLockControls, Localization.GetText(this.toolTip.GetToolTip(this.buttonLockControls), "ActionPadPanelDesigner_ButtonLockControls_ToolTip"));
            this.toolTip.SetToolTip(this.buttonMiddles, Localization.GetText(this.toolTip.GetToolTip(this.buttonMiddles), "ActionPadPanelDesigner_ButtonMiddles_ToolTip"));
            this.toolTip.SetToolTip(this.buttonRights, Localization.GetText(this.toolTip.GetToolTip(this.buttonRights), "ActionPadPanelDesigner_ButtonRights_ToolTip"));
            this.toolTip.SetToolTip(this.buttonSelectAll, Localization.GetText(this.toolTip.GetToolTip(this.buttonSelectAll), "ActionPadPanelDesigner_ButtonSelectAll_ToolTip"));
            this.toolTip.SetToolTip(this.buttonSendToBack, Localization.GetText(this.toolTip.GetToolTip(this.buttonSendToBack), "ActionPadPanelDesigner_ButtonSendToBack_ToolTip"));
            this.toolTip.SetToolTip(this.buttonTabOrder, Localization.GetText(this.toolTip.GetToolTip(this.buttonTabOrder), "ActionPadPanelDesigner_ButtonTabOrder_ToolTip"));
            this.toolTip.SetToolTip(this.buttonTops, Localization.GetText(this.toolTip.GetToolTip(this.buttonTops), "ActionPadPanelDesigner_ButtonTops_ToolTip"));
            this.toolTip.SetToolTip(this.buttonVertically, Localization.GetText(this.toolTip.GetToolTip(this.buttonVertically), "ActionPadPanelDesigner_ButtonVertically_ToolTip"));
            this.toolTip.SetToolTip(this.buttonVSDecrease, Localization.GetText(this.toolTip.GetToolTip(this.buttonVSDecrease), "ActionPadPanelDesigner_ButtonVSDecrease_ToolTip"));
            this.toolTip.SetToolTip(this.buttonVSEqual, Localization.GetText(this.toolTip.GetToolTip(this.buttonVSEqual), "ActionPadPanelDesigner_ButtonVSEqual_ToolTip"));
            this.toolTip.SetToolTip(this.buttonVSIncrease, Localization.GetText(this.toolTip.GetToolTip(this.buttonVSIncrease), "ActionPadPanelDesigner_ButtonVSIncrease_ToolTip"));
            this.toolTip.SetToolTip(this.buttonVSRemove, Localization.GetText(this.toolTip.GetToolTip(this.buttonVSRemove), "ActionPadPanelDesigner_ButtonVSRemove_ToolTip"));
            this.toolTip.SetToolTip(this.buttonWidth, Localization.GetText(this.toolTip.GetToolTip(this.buttonWidth), "ActionPadPanelDesigner_ButtonWidth_ToolTip"));
        }

        /// <summary>
        /// Creates the child controls, applies their resource texts, images and layout, and wires
        /// each side tool to ActionTool_Click. The tab order box is wired through CheckStateChanged
        /// and the lock box through CheckedChanged, which UpdateLockControlsButton relies on when
        /// it detaches and reattaches that handler. Layout is suspended while the controls are
        /// built and resumed at the end without forcing a layout pass.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ActionPadPanelDesignerCtrl));
            this.panelDesignerHostView = new Panel();
            this.toolBarButtonOpen = new ToolBarButton();
            this.toolBarButtonCut = new ToolBarButton();
            this.toolBarButtonCopy = new ToolBarButton();
            this.toolBarButtonPaste = new ToolBarButton();
            this.toolBarButtonDelete = new ToolBarButton();
            this.imageListToolBarRight = new ImageList(this.components);
            this.toolBarRight = new ToolBar();
            this.toolBarButtonAdd = new ToolBarButton();
            this.menuAddActionButton = new ContextMenu();
            this.menuItemSeparator0 = new MenuItem();
            this.menuItemAddActionButtonNormal = new MenuItem();
            this.menuItemAddActionButtonLarge = new MenuItem();
            this.menuItemAddActionButtonBroad = new MenuItem();
            this.menuItemSeparator1 = new MenuItem();
            this.menuItemAddTableLayoutPanel = new MenuItem();
            this.lblMiscellaneous = new Label();
            this.lblSpacing = new Label();
            this.lblSizingAligment = new Label();
            this.panelMain = new Panel();
            this.buttonFindNonVisible = new Button();
            this.buttonTabOrder = new CheckBox();
            this.buttonSelectAll = new Button();
            this.buttonSendToBack = new Button();
            this.buttonVertically = new Button();
            this.buttonBringToFront = new Button();
            this.buttonLockControls = new CheckBox();
            this.buttonHorizontally = new Button();
            this.buttonHSIncrease = new Button();
            this.buttonHSDecrease = new Button();
            this.buttonHSEqual = new Button();
            this.buttonVSRemove = new Button();
            this.buttonHSRemove = new Button();
            this.buttonVSDecrease = new Button();
            this.buttonVSEqual = new Button();
            this.buttonVSIncrease = new Button();
            this.buttonCenters = new Button();
            this.buttonHeight = new Button();
            this.buttonBottoms = new Button();
            this.buttonBoth = new Button();
            this.buttonTops = new Button();
            this.buttonMiddles = new Button();
            this.buttonLefts = new Button();
            this.buttonRights = new Button();
            this.buttonWidth = new Button();
            this.cmbSelectedComponents = new ComboBox();
            this.toolTip = new ToolTip(this.components);
            this.panelMain.SuspendLayout();
            this.SuspendLayout();
            //
            // panelDesignerHostView
            //
            resources.ApplyResources(this.panelDesignerHostView, "panelDesignerHostView");
            this.panelDesignerHostView.BorderStyle = BorderStyle.FixedSingle;
            this.panelDesignerHostView.CausesValidation = false;
            this.panelDesignerHostView.Name = "panelDesignerHostView";
            //
            // toolBarButtonOpen
            //
            resources.ApplyResources(this.toolBarButtonOpen, "toolBarButtonOpen");
            this.toolBarButtonOpen.Name = "toolBarButtonOpen";
            //
            // toolBarButtonCut
            //
            resources.ApplyResources(this.toolBarButtonCut, "toolBarButtonCut");
            this.toolBarButtonCut.Name = "toolBarButtonCut";
            //
            // toolBarButtonCopy
            //
            resources.ApplyResources(this.toolBarButtonCopy, "toolBarButtonCopy");
            this.toolBarButtonCopy.Name = "toolBarButtonCopy";
            //
            // toolBarButtonPaste
            //
            resources.ApplyResources(this.toolBarButtonPaste, "toolBarButtonPaste");
            this.toolBarButtonPaste.Name = "toolBarButtonPaste";
            //
            // toolBarButtonDelete
            //
            resources.ApplyResources(this.toolBarButtonDelete, "toolBarButtonDelete");
            this.toolBarButtonDelete.Name = "toolBarButtonDelete";
            //
            // imageListToolBarRight
            //
            this.imageListToolBarRight.ImageStream = (ImageListStreamer)resources.GetObject("imageListToolBarRight.ImageStream");
            this.imageListToolBarRight.TransparentColor = Color.Transparent;
            this.imageListToolBarRight.Images.SetKeyName(0, "add2.png");
            this.imageListToolBarRight.Images.SetKeyName(1, "folder.png");
            this.imageListToolBarRight.Images.SetKeyName(2, "cut.png");
            this.imageListToolBarRight.Images.SetKeyName(3, "copy.png");
            this.imageListToolBarRight.Images.SetKeyName(4, "paste.png");
            this.imageListToolBarRight.Images.SetKeyName(5, "delete2.png");
            //
            // toolBarRight
            //
            resources.ApplyResources(this.toolBarRight, "toolBarRight");
            this.toolBarRight.Buttons.AddRange(new ToolBarButton[] { this.toolBarButtonAdd, this.toolBarButtonOpen, this.toolBarButtonCut, this.toolBarButtonCopy, this.toolBarButtonPaste, this.toolBarButtonDelete });
            this.toolBarRight.Divider = false;
            this.toolBarRight.ImageList = this.imageListToolBarRight;
            this.toolBarRight.Name = "toolBarRight";
            this.toolBarRight.ButtonClick += new ToolBarButtonClickEventHandler(this.ToolBarRight_ButtonClick);
            //
            // toolBarButtonAdd
            //
            this.toolBarButtonAdd.DropDownMenu = this.menuAddActionButton;
            resources.ApplyResources(this.toolBarButtonAdd, "toolBarButtonAdd");
            this.toolBarButtonAdd.Name = "toolBarButtonAdd";
            this.toolBarButtonAdd.Style = ToolBarButtonStyle.DropDownButton;
            //
            // menuAddActionButton
            //
            this.menuAddActionButton.MenuItems.AddRange(new MenuItem[] { this.menuItemSeparator0, this.menuItemAddActionButtonNormal, this.menuItemAddActionButtonLarge, this.menuItemAddActionButtonBroad, this.menuItemSeparator1, this.menuItemAddTableLayoutPanel });
            //
            // menuItemSeparator0
            //
            this.menuItemSeparator0.Index = 0;
            resources.ApplyResources(this.menuItemSeparator0, "menuItemSeparator0");
            //
            // menuItemAddActionButtonNormal
            //
            this.menuItemAddActionButtonNormal.Checked = true;
            this.menuItemAddActionButtonNormal.Index = 1;
            this.menuItemAddActionButtonNormal.RadioCheck = true;
            resources.ApplyResources(this.menuItemAddActionButtonNormal, "menuItemAddActionButtonNormal");
            this.menuItemAddActionButtonNormal.Click += new EventHandler(this.MenuItemAddActionButton_Click);
            //
            // menuItemAddActionButtonLarge
            //
            this.menuItemAddActionButtonLarge.Index = 2;
            this.menuItemAddActionButtonLarge.RadioCheck = true;
            resources.ApplyResources(this.menuItemAddActionButtonLarge, "menuItemAddActionButtonLarge");
            this.menuItemAddActionButtonLarge.Click += new EventHandler(this.MenuItemAddActionButton_Click);
            //
            // menuItemAddActionButtonBroad
            //
            this.menuItemAddActionButtonBroad.Index = 3;
            this.menuItemAddActionButtonBroad.RadioCheck = true;
            resources.ApplyResources(this.menuItemAddActionButtonBroad, "menuItemAddActionButtonBroad");
            this.menuItemAddActionButtonBroad.Click += new EventHandler(this.MenuItemAddActionButton_Click);
            //
            // menuItemSeparator1
            //
            this.menuItemSeparator1.Index = 4;
            resources.ApplyResources(this.menuItemSeparator1, "menuItemSeparator1");
            //
            // menuItemAddTableLayoutPanel
            //
            this.menuItemAddTableLayoutPanel.Index = 5;
            resources.ApplyResources(this.menuItemAddTableLayoutPanel, "menuItemAddTableLayoutPanel");
            this.menuItemAddTableLayoutPanel.Click += new EventHandler(this.MenuItemAddTableLayoutPanel_Click);
            //
            // lblMiscellaneous
            //
            resources.ApplyResources(this.lblMiscellaneous, "lblMiscellaneous");
            this.lblMiscellaneous.FlatStyle = FlatStyle.Flat;
            this.lblMiscellaneous.Name = "lblMiscellaneous";
            //
            // lblSpacing
            //
            resources.ApplyResources(this.lblSpacing, "lblSpacing");
            this.lblSpacing.FlatStyle = FlatStyle.Flat;
            this.lblSpacing.Name = "lblSpacing";
            //
            // lblSizingAligment
            //
            resources.ApplyResources(this.lblSizingAligment, "lblSizingAligment");
            this.lblSizingAligment.FlatStyle = FlatStyle.Flat;
            this.lblSizingAligment.Name = "lblSizingAligment";
            //
            // panelMain
            //
            resources.ApplyResources(this.panelMain, "panelMain");
            this.panelMain.Controls.Add(this.panelDesignerHostView);
            this.panelMain.Controls.Add(this.toolBarRight);
            this.panelMain.Controls.Add(this.buttonFindNonVisible);
            this.panelMain.Controls.Add(this.buttonTabOrder);
            this.panelMain.Controls.Add(this.buttonSelectAll);
            this.panelMain.Controls.Add(this.buttonSendToBack);
            this.panelMain.Controls.Add(this.buttonVertically);
            this.panelMain.Controls.Add(this.buttonBringToFront);
            this.panelMain.Controls.Add(this.buttonLockControls);
            this.panelMain.Controls.Add(this.buttonHorizontally);
            this.panelMain.Controls.Add(this.buttonHSIncrease);
            this.panelMain.Controls.Add(this.buttonHSDecrease);
            this.panelMain.Controls.Add(this.buttonHSEqual);
            this.panelMain.Controls.Add(this.buttonVSRemove);
            this.panelMain.Controls.Add(this.buttonHSRemove);
            this.panelMain.Controls.Add(this.buttonVSDecrease);
            this.panelMain.Controls.Add(this.buttonVSEqual);
            this.panelMain.Controls.Add(this.buttonVSIncrease);
            this.panelMain.Controls.Add(this.buttonCenters);
            this.panelMain.Controls.Add(this.buttonHeight);
            this.panelMain.Controls.Add(this.buttonBottoms);
            this.panelMain.Controls.Add(this.buttonBoth);
            this.panelMain.Controls.Add(this.buttonTops);
            this.panelMain.Controls.Add(this.buttonMiddles);
            this.panelMain.Controls.Add(this.buttonLefts);
            this.panelMain.Controls.Add(this.buttonRights);
            this.panelMain.Controls.Add(this.buttonWidth);
            this.panelMain.Controls.Add(this.lblSizingAligment);
            this.panelMain.Controls.Add(this.lblSpacing);
            this.panelMain.Controls.Add(this.lblMiscellaneous);
            this.panelMain.Controls.Add(this.cmbSelectedComponents);
            this.panelMain.Name = "panelMain";
            //
            // buttonFindNonVisible
            //
            resources.ApplyResources(this.buttonFindNonVisible, "buttonFindNonVisible");
            this.buttonFindNonVisible.Name = "buttonFindNonVisible";
            this.toolTip.SetToolTip(this.buttonFindNonVisible, resources.GetString("buttonFindNonVisible.ToolTip"));
            this.buttonFindNonVisible.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonTabOrder
            //
            resources.ApplyResources(this.buttonTabOrder, "buttonTabOrder");
            this.buttonTabOrder.Name = "buttonTabOrder";
            this.toolTip.SetToolTip(this.buttonTabOrder, resources.GetString("buttonTabOrder.ToolTip"));
            this.buttonTabOrder.CheckStateChanged += new EventHandler(this.ActionTool_Click);
            //
            // buttonSelectAll
            //
            resources.ApplyResources(this.buttonSelectAll, "buttonSelectAll");
            this.buttonSelectAll.Name = "buttonSelectAll";
            this.toolTip.SetToolTip(this.buttonSelectAll, resources.GetString("buttonSelectAll.ToolTip"));
            this.buttonSelectAll.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonSendToBack
            //
            resources.ApplyResources(this.buttonSendToBack, "buttonSendToBack");
            this.buttonSendToBack.Name = "buttonSendToBack";
            this.toolTip.SetToolTip(this.buttonSendToBack, resources.GetString("buttonSendToBack.ToolTip"));
            this.buttonSendToBack.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonVertically
            //
            resources.ApplyResources(this.buttonVertically, "buttonVertically");
            this.buttonVertically.Name = "buttonVertically";
            this.toolTip.SetToolTip(this.buttonVertically, resources.GetString("buttonVertically.ToolTip"));
            this.buttonVertically.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonBringToFront
            //
            resources.ApplyResources(this.buttonBringToFront, "buttonBringToFront");
            this.buttonBringToFront.Name = "buttonBringToFront";
            this.toolTip.SetToolTip(this.buttonBringToFront, resources.GetString("buttonBringToFront.ToolTip"));
            this.buttonBringToFront.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonLockControls
            //
            resources.ApplyResources(this.buttonLockControls, "buttonLockControls");
            this.buttonLockControls.Name = "buttonLockControls";
            this.toolTip.SetToolTip(this.buttonLockControls, resources.GetString("buttonLockControls.ToolTip"));
            this.buttonLockControls.CheckedChanged += new EventHandler(this.ActionTool_Click);
            //
            // buttonHorizontally
            //
            resources.ApplyResources(this.buttonHorizontally, "buttonHorizontally");
            this.buttonHorizontally.Name = "buttonHorizontally";
            this.toolTip.SetToolTip(this.buttonHorizontally, resources.GetString("buttonHorizontally.ToolTip"));
            this.buttonHorizontally.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonHSIncrease
            //
            resources.ApplyResources(this.buttonHSIncrease, "buttonHSIncrease");
            this.buttonHSIncrease.Name = "buttonHSIncrease";
            this.toolTip.SetToolTip(this.buttonHSIncrease, resources.GetString("buttonHSIncrease.ToolTip"));
            this.buttonHSIncrease.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonHSDecrease
            //
            resources.ApplyResources(this.buttonHSDecrease, "buttonHSDecrease");
            this.buttonHSDecrease.Name = "buttonHSDecrease";
            this.toolTip.SetToolTip(this.buttonHSDecrease, resources.GetString("buttonHSDecrease.ToolTip"));
            this.buttonHSDecrease.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonHSEqual
            //
            resources.ApplyResources(this.buttonHSEqual, "buttonHSEqual");
            this.buttonHSEqual.Name = "buttonHSEqual";
            this.toolTip.SetToolTip(this.buttonHSEqual, resources.GetString("buttonHSEqual.ToolTip"));
            this.buttonHSEqual.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonVSRemove
            //
            resources.ApplyResources(this.buttonVSRemove, "buttonVSRemove");
            this.buttonVSRemove.Name = "buttonVSRemove";
            this.toolTip.SetToolTip(this.buttonVSRemove, resources.GetString("buttonVSRemove.ToolTip"));
            this.buttonVSRemove.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonHSRemove
            //
            resources.ApplyResources(this.buttonHSRemove, "buttonHSRemove");
            this.buttonHSRemove.Name = "buttonHSRemove";
            this.toolTip.SetToolTip(this.buttonHSRemove, resources.GetString("buttonHSRemove.ToolTip"));
            this.buttonHSRemove.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonVSDecrease
            //
            resources.ApplyResources(this.buttonVSDecrease, "buttonVSDecrease");
            this.buttonVSDecrease.Name = "buttonVSDecrease";
            this.toolTip.SetToolTip(this.buttonVSDecrease, resources.GetString("buttonVSDecrease.ToolTip"));
            this.buttonVSDecrease.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonVSEqual
            //
            resources.ApplyResources(this.buttonVSEqual, "buttonVSEqual");
            this.buttonVSEqual.Name = "buttonVSEqual";
            this.toolTip.SetToolTip(this.buttonVSEqual, resources.GetString("buttonVSEqual.ToolTip"));
            this.buttonVSEqual.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonVSIncrease
            //
            resources.ApplyResources(this.buttonVSIncrease, "buttonVSIncrease");
            this.buttonVSIncrease.Name = "buttonVSIncrease";
            this.toolTip.SetToolTip(this.buttonVSIncrease, resources.GetString("buttonVSIncrease.ToolTip"));
            this.buttonVSIncrease.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonCenters
            //
            resources.ApplyResources(this.buttonCenters, "buttonCenters");
            this.buttonCenters.Name = "buttonCenters";
            this.toolTip.SetToolTip(this.buttonCenters, resources.GetString("buttonCenters.ToolTip"));
            this.buttonCenters.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonHeight
            //
            resources.ApplyResources(this.buttonHeight, "buttonHeight");
            this.buttonHeight.Name = "buttonHeight";
            this.toolTip.SetToolTip(this.buttonHeight, resources.GetString("buttonHeight.ToolTip"));
            this.buttonHeight.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonBottoms
            //
            resources.ApplyResources(this.buttonBottoms, "buttonBottoms");
            this.buttonBottoms.Name = "buttonBottoms";
            this.toolTip.SetToolTip(this.buttonBottoms, resources.GetString("buttonBottoms.ToolTip"));
            this.buttonBottoms.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonBoth
            //
            resources.ApplyResources(this.buttonBoth, "buttonBoth");
            this.buttonBoth.Name = "buttonBoth";
            this.toolTip.SetToolTip(this.buttonBoth, resources.GetString("buttonBoth.ToolTip"));
            this.buttonBoth.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonTops
            //
            resources.ApplyResources(this.buttonTops, "buttonTops");
            this.buttonTops.Name = "buttonTops";
            this.toolTip.SetToolTip(this.buttonTops, resources.GetString("buttonTops.ToolTip"));
            this.buttonTops.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonMiddles
            //
            resources.ApplyResources(this.buttonMiddles, "buttonMiddles");
            this.buttonMiddles.Name = "buttonMiddles";
            this.toolTip.SetToolTip(this.buttonMiddles, resources.GetString("buttonMiddles.ToolTip"));
            this.buttonMiddles.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonLefts
            //
            resources.ApplyResources(this.buttonLefts, "buttonLefts");
            this.buttonLefts.Name = "buttonLefts";
            this.toolTip.SetToolTip(this.buttonLefts, resources.GetString("buttonLefts.ToolTip"));
            this.buttonLefts.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonRights
            //
            resources.ApplyResources(this.buttonRights, "buttonRights");
            this.buttonRights.Name = "buttonRights";
            this.toolTip.SetToolTip(this.buttonRights, resources.GetString("buttonRights.ToolTip"));
            this.buttonRights.Click += new EventHandler(this.ActionTool_Click);
            //
            // buttonWidth
            //
            resources.ApplyResources(this.buttonWidth, "buttonWidth");
            this.buttonWidth.Name = "buttonWidth";
            this.toolTip.SetToolTip(this.buttonWidth, resources.GetString("buttonWidth.ToolTip"));
            this.buttonWidth.Click += new EventHandler(this.ActionTool_Click);
            //
            // cmbSelectedComponents
            //
            resources.ApplyResources(this.cmbSelectedComponents, "cmbSelectedComponents");
            this.cmbSelectedComponents.CausesValidation = false;
            this.cmbSelectedComponents.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cmbSelectedComponents.Name = "cmbSelectedComponents";
            //
            // toolTip
            //
            this.toolTip.AutomaticDelay = 1000;
            //
            // ActionPadPanelDesignerCtrl
            //
            this.AutoScaleMode = AutoScaleMode.Inherit;
            this.Controls.Add(this.panelMain);
            resources.ApplyResources(this, "$this");
            this.Name = "ActionPadPanelDesignerCtrl";
            this.panelMain.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Values shared by every instance: the clipboard format name, the two lock images and the
        /// table panel toolbox item, all built once when the class is first used.
        /// </summary>
        private class Constants
        {
            ///////////////////
            // clipboard
            //

            public const string ClipboardId = "ActionPadPanelDesignerCtrl";

            ///////////////////
            // images
            //
            
            public static readonly Image UnlockedImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Status.Unlocked", 16, 16);
            /// <summary>
            /// Both images are loaded at 16 by 16 and swapped on the lock box by
            /// UpdateLockControlsButton.
            /// </summary>
            public static readonly Image LockedImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Status.Locked", 16, 16);

            ///////////////////
            // toolbox items
            //
            
            public static readonly ToolboxItem TableLayoutPanelToolboxItem = null;
            /// <summary>
            /// The table layout toolbox item is built once and shared by every add; new table
            /// panels get inset cell borders, auto size and grow by columns.
            /// </summary>
            static Constants()
            {

                TableLayoutPanelToolboxItem tableLayoutPanelToolboxItem = new TableLayoutPanelToolboxItem();
                tableLayoutPanelToolboxItem.Properties.Add("CellBorderStyle", System.Windows.Forms.TableLayoutPanelCellBorderStyle.Inset);
                tableLayoutPanelToolboxItem.Properties.Add("AutoSize", true);
                tableLayoutPanelToolboxItem.Properties.Add("GrowStyle", System.Windows.Forms.TableLayoutPanelGrowStyle.AddColumns);
                
                // The field is assigned only after all three properties are set, replacing its
                // null initializer.
                TableLayoutPanelToolboxItem = tableLayoutPanelToolboxItem;
            }
        }

        /// <summary>
        /// Public markup templates for CreatePanel(string); both define a contents object listing
        /// actionPadPanel1 and a panel of that name, so either one loads with the same root name.
        /// </summary>
        public class PanelTemplates
        {
            /// <summary>
            /// The standard template is a single empty ActionPadPanel 450 by 160, listed by name in
            /// the contents panel list.
            /// </summary>
            public static readonly string StandardLayoutPanel = "<?xml version='1.0' encoding='utf-8'?>\r\n\t\t\t\t\t\t\t<MyXaml \r\n\t\t\t\t\t\t\t\t\txmlns:def='Definition'\r\n\t\t\t\t\t\t\t\t\txmlns:ref='Reference'\r\n\t\t\t\t\t\t\t\t\txmlns:torvozo='TorvoZo.Windows.Forms'\r\n\t\t\t\t\t\t\t\t\txmlns:torvozo-res='TorvoZo.Resources'\r\n\t\t\t\t\t\t\t\t\txmlns='System.Windows.Forms'>\r\n\r\n\t\t\t\t\t\t\t\t<torvozo:ActionPadContents def:Name='theContents' >\r\n\t\t\t\t\t\t\t\t\t<Panels>\r\n\t\t\t\t\t\t\t\t\t\t<String>actionPadPanel1</String>\r\n\t\t\t\t\t\t\t\t\t</Panels>\r\n\t\t\t\t\t\t\t\t</torvozo:ActionPadContents>\r\n\r\n\t\t\t\t\t\t\t\t<torvozo:ActionPadPanel def:Name='actionPadPanel1' Size='450,160' >\r\n\t\t\t\t\t\t\t\t</torvozo:ActionPadPanel>\r\n\t\t\t\t\t\t\t</MyXaml>";

            /// <summary>
            /// This template holds a 400 by 160 panel filled by a 2-by-2 table whose columns and
            /// rows each take 50 percent.
            /// </summary>
            public static readonly string TableLayoutPanel = "<?xml version='1.0' encoding='utf-8'?>\r\n\t\t\t\t\t\t\t<MyXaml \r\n\t\t\t\t\t\t\t\t\txmlns:def='Definition'\r\n\t\t\t\t\t\t\t\t\txmlns:ref='Reference'\r\n\t\t\t\t\t\t\t\t\txmlns:torvozo='TorvoZo.Windows.Forms'\r\n\t\t\t\t\t\t\t\t\txmlns:torvozo-res='TorvoZo.Resources'\r\n\t\t\t\t\t\t\t\t\txmlns='System.Windows.Forms'>\r\n\r\n\t\t\t\t\t\t\t\t<torvozo:ActionPadContents def:Name='theContents' >\r\n\t\t\t\t\t\t\t\t\t<Panels>\r\n\t\t\t\t\t\t\t\t\t\t<String>actionPadPanel1</String>\r\n\t\t\t\t\t\t\t\t\t</Panels>\r\n\t\t\t\t\t\t\t\t</torvozo:ActionPadContents>\r\n\r\n\t\t\t\t\t\t\t\t<torvozo:ActionPadPanel def:Name='actionPadPanel1' Size='400,160' >\r\n\t\t\t\t\t\t\t\t<Controls>\r\n\t\t\t\t\t\t\t\t\t<TableLayoutPanel def:Name='tableLayoutPanel1' Location='0,0' Size='100,100' AutoSize='true' GrowStyle='AddColumns' CellBorderStyle='Inset' RowCount='2' ColumnCount='2' Dock='Fill' >\r\n\t\t\t\t\t\t\t\t\t<ColumnStyles>\r\n\t\t\t\t\t\t\t\t\t  <ColumnStyle SizeType='Percent' Width='50' />\r\n\t\t\t\t\t\t\t\t\t  <ColumnStyle SizeType='Percent' Width='50' />\r\n\t\t\t\t\t\t\t\t\t</ColumnStyles>\r\n\t\t\t\t\t\t\t\t\t<RowStyles>\r\n\t\t\t\t\t\t\t\t\t  <RowStyle SizeType='Percent' Height='50' />\r\n\t\t\t\t\t\t\t\t\t  <RowStyle SizeType='Percent' Height='50' />\r\n\t\t\t\t\t\t\t\t\t</RowStyles>\r\n\t\t\t\t\t\t\t\t\t</TableLayoutPanel>\r\n\t\t\t\t\t\t\t\t</Controls>\r\n\t\t\t\t\t\t\t\t</torvozo:ActionPadPanel>\r\n\t\t\t\t\t\t\t</MyXaml>";
        }
    }
}

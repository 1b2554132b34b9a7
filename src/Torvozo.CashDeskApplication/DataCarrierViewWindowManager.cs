/*
 * Provides the cash desk window that reads a data carrier, shows it as a tree of carrier,
 * applications and permissions, and offers reports and actions for the selected node.
 * LoadDataCarrierInformation reads the carrier through DataCarrierHelperClass, rebuilds the tree
 * and picks a node. Setting SelectedNode fetches that node's reports and calls
 * UpdateDataCarrierViewPad, which refills _actions and rebuilds the action pad from the pad
 * definition the constructor loaded. DoAction validates an action for the selected level, gathers
 * attribute values through a list picker, a secondary window or the defaults, and then either
 * performs the action on the service and reloads the carrier, or turns it into product operations
 * exposed by OperationsToAdd before asking to close. Every service call takes the login, shift,
 * transaction and product operation from the shared Context, plus the views held in the tags of
 * the selected node and its parents.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Reflection;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.Helpers;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;

namespace Torvozo.CashDeskApplication
{
    /// <summary>
    /// A window manager to manage all data carrier actions.
    /// </summary>
    internal class DataCarrierViewWindowManager : Torvozo.CashDeskPresentationLayer.DataCarrierViewWindowManager
    {
        /// <summary>
        /// Text domain that FindMessage passes to the localization lookup; each LocalizationEnum
        /// value is a text number inside this domain.
        /// </summary>
        private const int _cLocalizationDomain = 19;

        private Context _context;
        /// <summary>
        /// Medium used when the carrier is reloaded after an action or an eject.
        /// LoadDataCarrierInformation sets it to RfCard, or to BarcodeAndRfCard when that was the
        /// medium requested.
        /// </summary>
        private CashDeskPresentationLayer.DataCarrierLoadingMediumEnum _loadingMedium = CashDeskPresentationLayer.DataCarrierLoadingMediumEnum.Barcode;
        /// <summary>
        /// Number of non-null permission nodes added during the last tree build; it is reset to
        /// zero before each rebuild.
        /// </summary>
        private int _permissionsCount;
        /// <summary>
        /// Actions offered for the selected node, keyed by action Id. UpdateDataCarrierViewPad
        /// refills it, and both GetActionInfoEnabledValue and DoAction resolve a button's first
        /// reference id through it.
        /// </summary>
        private Dictionary<string, DataCarrierActionView> _actions = new Dictionary<string, DataCarrierActionView>();
        /// <summary>
        /// Panel that was current right after the pad was last computed; GetActionPadStartPanel
        /// returns it.
        /// </summary>
        private System.Windows.Forms.Control _actionPadStartPanel;
        private DataCarrierView _dataCarrierView;
        private ActionPad _dataCarrierViewPad = new ActionPad();
        /// <summary>
        /// Action pad definition text, read in the constructor from the database value or from a
        /// file. While it is null or empty, UpdateDataCarrierViewPad does nothing.
        /// </summary>
        private string _actionPadString;
        private System.Drawing.Icon _defaultIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.Ticket-View");
        private System.Drawing.Image _defaultImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Ticket-View", 32, 32);
        /// <summary>
        /// Top of the tree, tagged with the DataCarrierView. It is null until a carrier has been
        /// read successfully and is cleared at the start of each reload.
        /// </summary>
        private System.Windows.Forms.TreeNode _rootNode;
        private System.Windows.Forms.TreeNode _selectedNode;
        /// <summary>
        /// Created only when the first carrier, application or permission that has an image is
        /// added. Images are keyed by the view Id, which each node then uses as its ImageKey.
        /// </summary>
        private System.Windows.Forms.ImageList _nodeImageList;
        /// <summary>
        /// Reports for the selected node wrapped as OneToOneRelationStruct. It stays null when the
        /// node has no reports or its level is not recognized.
        /// </summary>
        private OneToOneRelationStruct[] _reportViews;
        /// <summary>
        /// Medium of the most recent read, including the BarcodeAndRfCard retry. When it is
        /// BarcodeAndRfCard, a successful action does not trigger a reload.
        /// </summary>
        private CashDeskPresentationLayer.DataCarrierLoadingMediumEnum _lastUsedMedium = DataCarrierLoadingMediumEnum.Barcode;
        /// <summary>
        /// Set when an operation macro action finishes, just before the window asks to close with
        /// DialogResult OK.
        /// </summary>
        private ProductOperationView[] _operationsToAdd;

        /// <summary>
        /// Looks up localized text by casting the enum value to its number within
        /// _cLocalizationDomain. Callers treat a null or empty result as missing text.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="DataCarrierViewWindowManager"/> class.
        /// </summary>
        /// <param name="context">The context.</param>
        /// <exception cref="System.ArgumentNullException"/>
        public DataCarrierViewWindowManager(Context context)
        {
            // The context is dereferenced by every service call in this class, so it is rejected
            // at once.
            if (context == null)
                throw new ArgumentNullException("context");

            _context = context;
            this.ValidationLayout = SecondaryWindowForm.ValidationLayoutEnum.DetailView;
            this.Size = PresentationLayerHelper.cStandardWindowSize;
            var touchRight = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            // The touch screen extension stays on unless the service explicitly returns false; a
            // null right counts as allowed.
            this.UseTouchScreenExtension = (touchRight == null) || touchRight.Value;
            this.TitleIcon = _defaultIcon;
            var titleText = FindMessage(LocalizationEnum.TitleText);
            if (!string.IsNullOrEmpty(titleText))
                this.TitleText = titleText;
            var definitionText = FindMessage(LocalizationEnum.DefinitionText);
            if (!string.IsNullOrEmpty(definitionText))
                this.DefinitionText = definitionText;
            this.DefinitionImage = _defaultImage;
            // The pad definition must be loaded before UpdateDataCarrierViewPad runs. With no pad
            // configured, _actionPadString stays null and the pad is never computed.
            var actionPad = ActionPadServiceManager.MyInstance.GetMainActionPad(_context.Login.GetServicesLogin(), ActionPadRoleEnum.CashDesk_DataCarrierView);
            if (actionPad != null)
            {
                // For a Database medium, Value holds the definition text itself. Otherwise Value
                // is treated as a file path, and the file contents become the definition.
                if (actionPad.XmlMedium == XmlMediumEnum.Database)
                {
                    _actionPadString = actionPad.Value;
                }
                else
                {
                    _actionPadString = File.ReadAllText(actionPad.Value);
                }
            }
            // No node is selected yet, so the pad is computed with no carrier actions; it is
            // recomputed each time the selection changes.
            UpdateDataCarrierViewPad();
            this.DataCarrierViewPad.ButtonClicked += new EventHandler(DataCarrierViewPad_ButtonClicked);
        }

        /// <summary>
        /// Root node of the tree with the data carrier information.
        /// </summary>
        public override System.Windows.Forms.TreeNode RootNode
        {
            get { return _rootNode; }
        }

        /// <summary>
        /// Gets or sets the selected node.
        /// </summary>
        public override System.Windows.Forms.TreeNode SelectedNode
        {
            get
            {
                return _selectedNode;
            }
            set
            {
                // The wait cursor is shown even when the value does not change, and the saved
                // cursor is restored at the end in both cases.
                var currentWaitCursor = this.Cursor;
                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                // Assigning the node that is already selected skips the report and pad refresh;
                // only issuing follow-up is re-enabled.
                if (SelectedNode != value)
                {
                    // Issuing follow-up is turned off while the reports and the pad are rebuilt,
                    // and turned back on below whether or not the selection changed.
                    IssuingManager.EnableIssuingFollowUp(false, this);
                    _selectedNode = value;
                    // Old reports are dropped before the new node is checked, so a node of unknown
                    // level ends with Reports null.
                    _reportViews = null;
                    ReportView[] reports = null;
                    // The level comes from the node's Tag. For application and permission nodes,
                    // the parent chain must carry the matching views, because the service needs
                    // the whole path from the carrier down.
                    if ((SelectedNode != null) && (SelectedNode.Tag is DataCarrierView))
                    {
                        var dataCarrierView = (DataCarrierView)SelectedNode.Tag;
                        reports = DataCarrierServiceManager.MyInstance.GetDataCarrierReports(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, dataCarrierView);
                    }
                    else if ((SelectedNode != null) && (SelectedNode.Tag is DataCarrierApplicationView) && (SelectedNode.Parent != null) && (SelectedNode.Parent.Tag is DataCarrierView))

                    {
                        var dataCarrierView = (DataCarrierView)SelectedNode.Parent.Tag;
                        var applicationView = (DataCarrierApplicationView)SelectedNode.Tag;
                        reports = DataCarrierServiceManager.MyInstance.GetApplicationReports(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation,
                            dataCarrierView, applicationView);
                    }
                    else if ((SelectedNode != null) && (SelectedNode.Tag is DataCarrierPermissionView) && (SelectedNode.Parent != null) && (SelectedNode.Parent.Tag is DataCarrierApplicationView) &&
                        (SelectedNode.Parent.Parent != null) && (SelectedNode.Parent.Parent.Tag is DataCarrierView))
                    {
                        var dataCarrierView = (DataCarrierView)SelectedNode.Parent.Parent.Tag;
                        var applicationView = (DataCarrierApplicationView)SelectedNode.Parent.Tag;
                        var permissionView = (DataCarrierPermissionView)SelectedNode.Tag;
                        reports = DataCarrierServiceManager.MyInstance.GetPermissionReports(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation,
                            dataCarrierView, applicationView, permissionView);
                    }
                    if ((reports != null) && (reports.Length > 0))
                    {
                        var views = new List<OneToOneRelationStruct>(reports.Length);
                        // Each report is paired with its display text, so the list control can
                        // show the text while keeping the ReportView as the related object.
                        Array.ForEach(reports, (delegate(ReportView view) { views.Add(new OneToOneRelationStruct(view, view.StringRepresentation)); }));
                        _reportViews = views.ToArray();
                    }
                    // Listeners are told about both the selection and the reports; the pad refresh
                    // then raises its own DataCarrierViewPad change.
                    this.OnPropertyChanged(new PropertyChangedEventArgs("SelectedNode"));
                    this.OnPropertyChanged(new PropertyChangedEventArgs("Reports"));
                    UpdateDataCarrierViewPad();
                }
                IssuingManager.EnableIssuingFollowUp(true, this);
                this.Cursor = currentWaitCursor;
            }
        }

        /// <summary>
        /// The list of images used to retrieve images assigned to controls.
        /// </summary>
        public override System.Windows.Forms.ImageList NodeImageList
        {
            get { return _nodeImageList; }
        }

        /// <summary>
        /// The list of reports to show the associate action.
        /// </summary>
        public override OneToOneRelationStruct[] Reports
        {
            get { return _reportViews; }
        }

        /// <summary>
        /// The action pad with all data carrier actions.
        /// </summary>
        public override ActionPad DataCarrierViewPad
        {
            get { return _dataCarrierViewPad; }
        }

        /// <summary>
        /// The list of operations to add to the product operation cart.
        /// </summary>
        public ProductOperationView[] OperationsToAdd
        {
            get { return _operationsToAdd; }
        }

        /// <summary>
        /// <see cref="WindowManager.Dispose(bool)"/> is overridden.
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            // Managed resources are released only on an explicit Dispose; finalizer-driven calls
            // go straight to the base class.
            if (disposing)
            {
                if (_dataCarrierViewPad != null)
                {
                    // The handler is detached before the pad is disposed. A new delegate for the
                    // same method and target compares equal, so this removes the subscription made
                    // in the constructor.
                    this.DataCarrierViewPad.ButtonClicked -= new EventHandler(DataCarrierViewPad_ButtonClicked);
                    _dataCarrierViewPad.Dispose();
                    _dataCarrierViewPad = null;
                }
                if (_defaultIcon != null)
                    _defaultIcon.Dispose();
                if (_defaultImage != null)
                    _defaultImage.Dispose();
                // Ends this window's use of reports, matching the UseReport calls made whenever a
                // report document is fetched.
                ReportServiceManager.MyInstance.DontUseAnyMoreReports();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Only ActionButton senders are handled; the helper receives this manager and the pad, and
        /// any other sender is ignored.
        /// </summary>
        private void DataCarrierViewPad_ButtonClicked(object sender, EventArgs e)
        {
            if (sender is ActionButton)
            {
                ActionButton button = (ActionButton)sender;
                HelperClass.DoActionGeneric(_context.Login, this, this.DataCarrierViewPad, button);
            }
        }

        /// <summary>
        /// Decides whether a pad button is enabled. Everything is disabled when the pad is disabled
        /// or the info is null. An Action needs a non-empty first reference id that is present in
        /// _actions, meaning it is offered for the current node. An OperationMacro only needs a
        /// non-empty first id. ShowPanel, HidePanel and EjectMedium are always enabled, and any
        /// other action, HideAllPanels included, is disabled.
        /// </summary>
        private bool GetActionInfoEnabledValue(ActionInfoView actionInfo)
        {
            // Entry and exit tracing logs the action name, or an empty string when there is no
            // info.
            if (TraceHelper.UseMethodCallTracking)
                TraceHelper.TraceMethodEntered(MethodInfo.GetCurrentMethod(), actionInfo != null ? actionInfo.Action.ToString() : String.Empty);
            try
            {
                if ((actionInfo == null) || (!this.DataCarrierViewPad.Enabled))
                    return false;
                switch (actionInfo.Action)
                {
                    case ActionPadActionEnum.Action:
                        return (((actionInfo.ReferenceIds != null) && (actionInfo.ReferenceIds.Length > 0)) &&
                                ((actionInfo.ReferenceIds[0] != null) && (actionInfo.ReferenceIds[0] != string.Empty) && (_actions.ContainsKey(actionInfo.ReferenceIds[0]))));
                    case ActionPadActionEnum.OperationMacro:
                        return (((actionInfo.ReferenceIds != null) && (actionInfo.ReferenceIds.Length > 0)) && ((actionInfo.ReferenceIds[0] != null) && (actionInfo.ReferenceIds[0] != string.Empty)));
                    case ActionPadActionEnum.ShowPanel:
                    case ActionPadActionEnum.HidePanel:
                    case ActionPadActionEnum.EjectMedium:
                        return true;
                    default:
                        return false;
                }
            }
            finally
            {
                // Runs in finally, so exit is traced for every return path of the switch.
                if (TraceHelper.UseMethodCallTracking)
                    TraceHelper.TraceMethodLeft(MethodInfo.GetCurrentMethod(), actionInfo != null ? actionInfo.Action.ToString() : String.Empty);
            }
        }

        private System.Windows.Forms.Control GetActionPadStartPanel()
        {
            return _actionPadStartPanel;
        }

        /// <summary>
        /// Runs a pad action for the selected node. It returns false for a null info and for macro
        /// and panel actions, which are not handled here, and true for every other case, including
        /// cancelled or failed actions. Only Action and EjectMedium have behaviour. The other
        /// action kinds fall through and return true.
        /// </summary>
        private bool DoAction(ActionInfoView actionInfo, bool buttonUsesBlocked)
        {
            if (actionInfo == null)
                return (false);
            if ((actionInfo.Action == ActionPadActionEnum.OperationMacro) || (actionInfo.Action == ActionPadActionEnum.ShowPanel) ||
                (actionInfo.Action == ActionPadActionEnum.HidePanel) || (actionInfo.Action == ActionPadActionEnum.HideAllPanels))
                return (false);
            // The caller's cursor is saved here and restored in finally, whatever the inner steps
            // set it to.
            var cursor = this.Cursor;
            this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
            var result = true;
            // These secondary window managers are created only for some attribute counts, and the
            // finally block disposes them.
            DataCarrierApplicationWindowManager windowManager = null;
            DataCarrierPermissionWindowManager permissionManager = null;
            if (TraceHelper.UseMethodCallTracking)
                TraceHelper.TraceMethodEntered(MethodInfo.GetCurrentMethod(), string.Format("{0};usesBlocked={1}", actionInfo.Action, buttonUsesBlocked));
            try
            {
                ValidationView validation;
                switch (actionInfo.Action)
                {
                    case ActionPadActionEnum.Action:
                        // An id that is missing from _actions, for example one stale after a
                        // selection change, quietly ends the action.
                        if (((actionInfo.ReferenceIds == null) || (actionInfo.ReferenceIds.Length < 1) ||
                            (!_actions.ContainsKey(actionInfo.ReferenceIds[0]))))
                            return (result);
                        var dataCarrierAction = _actions[actionInfo.ReferenceIds[0]];
                        if (dataCarrierAction == null)
                            return (result);
                        DataCarrierView dataCarrierView = null;
                        DataCarrierApplicationView dataCarrierApplicationView = null;
                        DataCarrierPermissionView dataCarrierPermissionView = null;
                        // Collects the view path from the selected node up to the carrier. Views
                        // below the selected level stay null, and the service overload chosen
                        // below matches the level.
                        if (this.SelectedNode.Tag is DataCarrierView)
                        {
                            dataCarrierView = (DataCarrierView)this.SelectedNode.Tag;
                        }
                        else if (this.SelectedNode.Tag is DataCarrierApplicationView)
                        {
                            dataCarrierView = (DataCarrierView)this.SelectedNode.Parent.Tag;
                            dataCarrierApplicationView = (DataCarrierApplicationView)this.SelectedNode.Tag;
                        }
                        else if (this.SelectedNode.Tag is DataCarrierPermissionView)
                        {
                            dataCarrierView = (DataCarrierView)this.SelectedNode.Parent.Parent.Tag;
                            dataCarrierApplicationView = (DataCarrierApplicationView)this.SelectedNode.Parent.Tag;
                            dataCarrierPermissionView = (DataCarrierPermissionView)this.SelectedNode.Tag;
                        }
                        validation = null;
                        if (this.SelectedNode.Tag is DataCarrierView)
                        {
                            validation = DataCarrierServiceManager.MyInstance.ValidateDataCarrierAction(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation,
                                dataCarrierView, dataCarrierAction);
                        }
                        else if (this.SelectedNode.Tag is DataCarrierApplicationView)
                        {
                            validation = DataCarrierServiceManager.MyInstance.ValidateApplicationAction(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation,
                                dataCarrierView, dataCarrierApplicationView, dataCarrierAction);
                        }
                        else if (this.SelectedNode.Tag is DataCarrierPermissionView)
                        {
                            validation = DataCarrierServiceManager.MyInstance.ValidatePermissionAction(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation,
                                dataCarrierView, dataCarrierApplicationView, dataCarrierPermissionView, dataCarrierAction);
                        }
                        // The wait cursor is dropped before a failure message is shown. The helper
                        // is called for every validation, including success and null, and only a
                        // false result stops the action.
                        if ((validation != null) && !validation.Value)
                        {
                            this.Cursor = System.Windows.Forms.Cursors.Default;
                        }
                        HelperClass.ShowValidationViewMessage(this, validation);
                        if ((validation != null) && (!validation.Value))
                            return (result);
                        AttributeTypeView[] attributeTypes = null;
                        AttributeView[] attributes = null;
                        System.Windows.Forms.Control controlBack = null;
                        IListDataControlManager listDataControlManager = null;
                        // Caption is the action text, a colon, then the selected node's text, for
                        // example "Reload: Card 42". It heads whichever dialog collects the
                        // attributes.
                        string caption = dataCarrierAction.StringRepresentation + Torvozo.Internationalization.LocalizedText.Colon;
                        string listAttributeTypeViewId = null;
                        if (this.SelectedNode.Tag is DataCarrierView)
                        {
                            caption = caption + " " + dataCarrierView.StringRepresentation;
                            attributeTypes = DataCarrierServiceManager.MyInstance.GetDataCarrierActionAttributeTypes(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation,
                                dataCarrierView, dataCarrierAction);
                            if ((attributeTypes != null) && (attributeTypes.Length > 0))
                            {
                                // At carrier level, the first list attribute type found gets a
                                // list picker, whatever the number of types. There is no dedicated
                                // window for three or more types at this level.
                                foreach (var attributeType in attributeTypes)
                                {
                                    if (attributeType is ListAttributeTypeView)
                                    {
                                        listAttributeTypeViewId = attributeType.Id;
                                        listDataControlManager = HelperClass.GetListAttributeTypeViewControlManager((ListAttributeTypeView)attributeType);
                                        controlBack = new PresentationLayer.ControlListData(listDataControlManager);
                                        break;
                                    }
                                }
                            }
                        }
                        else if (this.SelectedNode.Tag is DataCarrierApplicationView)
                        {
                            caption = caption + " " + dataCarrierApplicationView.StringRepresentation;
                            attributeTypes = DataCarrierServiceManager.MyInstance.GetApplicationActionAttributeTypes(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation,
                                dataCarrierView, dataCarrierApplicationView, dataCarrierAction);
                            if ((attributeTypes != null) && (attributeTypes.Length > 0))
                            {
                                // Application and permission levels choose the input by attribute
                                // count. One list type gets a picker, exactly three use
                                // DataCarrierApplicationWindowManager, and more than three use
                                // DataCarrierPermissionWindowManager. Two types, or one non-list
                                // type, fall through to default values.
                                if ((attributeTypes.Length == 1) && (attributeTypes[0] is ListAttributeTypeView))
                                {
                                    listAttributeTypeViewId = attributeTypes[0].Id;
                                    listDataControlManager = HelperClass.GetListAttributeTypeViewControlManager((ListAttributeTypeView)attributeTypes[0]);
                                    controlBack = new PresentationLayer.ControlListData(listDataControlManager);
                                }
                                else if (attributeTypes.Length == 3)
                                {
                                    windowManager = new DataCarrierApplicationWindowManager(attributeTypes);
                                }
                                else if (attributeTypes.Length > 3)
                                {
                                    // At application level, dataCarrierPermissionView is still
                                    // null here, so the permission window gets a null permission.
                                    permissionManager = new DataCarrierPermissionWindowManager(_context, dataCarrierView, dataCarrierApplicationView, dataCarrierPermissionView, dataCarrierAction, attributeTypes);
                                }
                            }
                        }
                        else if (this.SelectedNode.Tag is DataCarrierPermissionView)
                        {
                            caption = caption + " " + dataCarrierPermissionView.StringRepresentation;
                            attributeTypes = DataCarrierServiceManager.MyInstance.GetPermissionActionAttributeTypes(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation,
                                dataCarrierView, dataCarrierApplicationView, dataCarrierPermissionView, dataCarrierAction);
                            if ((attributeTypes != null) && (attributeTypes.Length > 0))
                            {
                                if ((attributeTypes.Length == 1) && (attributeTypes[0] is ListAttributeTypeView))
                                {
                                    listAttributeTypeViewId = attributeTypes[0].Id;
                                    listDataControlManager = HelperClass.GetListAttributeTypeViewControlManager((ListAttributeTypeView)attributeTypes[0]);
                                    controlBack = new PresentationLayer.ControlListData(listDataControlManager);
                                }
                                else if (attributeTypes.Length == 3)
                                {
                                    windowManager = new DataCarrierApplicationWindowManager(attributeTypes);
                                }
                                else if (attributeTypes.Length > 3)
                                {
                                    permissionManager = new DataCarrierPermissionWindowManager(_context, dataCarrierView, dataCarrierApplicationView, dataCarrierPermissionView, dataCarrierAction, attributeTypes);
                                }
                            }
                        }
                        var showDialog = true;
                        // The loop repeats only when an operation macro's single product operation
                        // fails cart validation and a dialog exists, so the user can enter the
                        // attributes again.
                        while (showDialog)
                        {
                            showDialog = false;
                            if (controlBack != null)
                            {
                                SecondaryWindowManager listWindowManager = new SecondaryWindowManager
                                {
                                    ValidationLayout = SecondaryWindowForm.ValidationLayoutEnum.ListValidation,
                                    TitleIcon = this.TitleIcon,
                                    DefinitionImage = this.DefinitionImage,
                                    DefinitionText = this.DefinitionText,
                                    TitleText = this.TitleText,
                                    ControlHeader = caption,
                                    Size = PresentationLayerHelper.cSecondaryWindowSmallSize
                                };
                                // DialogResult is read right after the event is raised, so the
                                // event handler has to show the window before returning. The list
                                // window manager is disposed immediately afterwards.
                                var args = new SecondaryWindowEventArgs(listWindowManager, controlBack);
                                this.OnSecondaryWindowRequired(args);
                                var listDialogResult = listWindowManager.DialogResult;
                                listWindowManager.Dispose();
                                // On cancel, the picker control and its manager are disposed here,
                                // since the finally block only disposes the two window managers.
                                if (listDialogResult != System.Windows.Forms.DialogResult.OK)
                                {
                                    if (listDataControlManager != null)
                                        listDataControlManager.Dispose();
                                    controlBack.Dispose();
                                    return (result);
                                }
                                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                                if ((controlBack is ControlListData) &&
                                    (listDataControlManager != null))
                                {
                                    // The picked value becomes a single AttributeView with a fresh
                                    // Guid id, the list type id, and the selected item, or null
                                    // when nothing was picked.
                                    var listItem = (ListItem)listDataControlManager.Value;
                                    ListItemView currentListItemView = null;
                                    if (listItem != null)
                                        currentListItemView = new ListItemView(listItem.Id, listItem.Name);
                                    attributes = new AttributeView[] {new AttributeView(Guid.NewGuid().ToString(), null, listAttributeTypeViewId, currentListItemView, 0)};
                                }
                            }
                            else if (windowManager != null)
                            {
                                windowManager.ControlHeader = caption;
                                this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(windowManager, null));
                                if (windowManager.DialogResult != System.Windows.Forms.DialogResult.OK)
                                    return (result);
                                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                                attributes = windowManager.Attributes;
                            }
                            else if (permissionManager != null)
                            {
                                permissionManager.ControlHeader = caption;
                                this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(permissionManager, null));
                                if (permissionManager.DialogResult != System.Windows.Forms.DialogResult.OK)
                                    return result;
                                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                                attributes = permissionManager.Attributes;

                            }
                            else if ((attributeTypes != null) && (attributeTypes.Length > 0))
                            {
                                var list = new System.Collections.Generic.List<AttributeView>(attributeTypes.Length);
                                // The pad width is trunc(count / 10) + 1 zeros. For 3 types the
                                // format is "0", giving suffixes 0 to 2. For 12 types it is
                                // trunc(1.2) + 1 = 2, so "00", giving suffixes 00 to 11.
                                var count = new string('0', (int)(Math.Truncate((decimal)(attributeTypes.Length) / new decimal(10))) + 1);
                                for (var i = 0; i < attributeTypes.Length; i++)
                                    list.Add(new AttributeView(attributeTypes[i].Id + "-" + i.ToString(count), attributeTypes[i].StringRepresentation + "-" + i.ToString(count), attributeTypes[i].Id, attributeTypes[i].DefaultValue, 0));
                                attributes = list.ToArray();
                            }
                            // NoOperation and NonTransactioned actions run on the service.
                            // OperationMacro actions are turned into product operations instead,
                            // and any other type does nothing after the attributes are collected.
                            if ((dataCarrierAction.Type == CashDeskServices.DataCarrierActionTypeEnum.NoOperation) || (dataCarrierAction.Type == CashDeskServices.DataCarrierActionTypeEnum.NonTransactioned))
                            {
                                TorvoZo.Windows.Forms.StandardMessageBoxButtons buttonYesNo = TorvoZo.Windows.Forms.StandardMessageBoxButtons.YesNo;
                                // Only NoOperation actions with fewer than two attribute types ask
                                // for confirmation. The question lists the action and the selected
                                // carrier, application or permission on separate lines.
                                if (dataCarrierAction.Type != CashDeskServices.DataCarrierActionTypeEnum.NonTransactioned)
                                {
                                    if ((attributeTypes == null) || (attributeTypes.Length < 2))
                                    {
                                        var question = FindMessage(LocalizationEnum.ConfirmAction);
                                        question = question + "\n" + FindMessage(LocalizationEnum.Action) + LocalizedText.Colon + " " + dataCarrierAction.StringRepresentation;
                                        if (this.SelectedNode.Tag is DataCarrierView)
                                        {
                                            question = question + "\n" + FindMessage(LocalizationEnum.DataCarrier) + LocalizedText.Colon + " " + dataCarrierView.StringRepresentation;
                                        }
                                        else if (this.SelectedNode.Tag is DataCarrierApplicationView)
                                        {
                                            question = question + "\n" + FindMessage(LocalizationEnum.Application) + LocalizedText.Colon + " " + dataCarrierApplicationView.StringRepresentation;
                                        }
                                        else if (this.SelectedNode.Tag is DataCarrierPermissionView)
                                        {
                                            question = question + "\n" + FindMessage(LocalizationEnum.Permission) + LocalizedText.Colon + " " + dataCarrierPermissionView.StringRepresentation;
                                        }
                                        buttonYesNo = HelperClass.ShowQuestionMessageBox(this, question, string.Empty);
                                    }
                                }
                                // The action runs only when the value is YesNo. That is also the
                                // initial value, so actions that skip the question always run.
                                if (buttonYesNo == TorvoZo.Windows.Forms.StandardMessageBoxButtons.YesNo)
                                {
                                    ValidationView executeActionValidation = null;
                                    if (this.SelectedNode.Tag is DataCarrierView)
                                    {
                                        executeActionValidation = DataCarrierServiceManager.MyInstance.PerformDataCarrierAction(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation,
                                            dataCarrierView, dataCarrierAction, attributes);
                                    }
                                    else if (this.SelectedNode.Tag is DataCarrierApplicationView)
                                    {
                                        executeActionValidation = DataCarrierServiceManager.MyInstance.PerformApplicationAction(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation,
                                            dataCarrierView, dataCarrierApplicationView, dataCarrierAction, attributes);
                                    }
                                    else if (this.SelectedNode.Tag is DataCarrierPermissionView)
                                    {
                                        executeActionValidation = DataCarrierServiceManager.MyInstance.PerformPermissionAction(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation,
                                            dataCarrierView, dataCarrierApplicationView, dataCarrierPermissionView, dataCarrierAction, attributes);
                                    }
                                    // The cursor is reset before the result message is shown. The
                                    // helper gets the validation even when it is null or
                                    // successful.
                                    this.Cursor = System.Windows.Forms.Cursors.Default;
                                    HelperClass.ShowValidationViewMessage(this, executeActionValidation);
                                    // After a successful transactioned action, the carrier is read
                                    // again with _loadingMedium to refresh the tree. This is
                                    // skipped when the last read used BarcodeAndRfCard.
                                    if ((dataCarrierAction.Type != CashDeskServices.DataCarrierActionTypeEnum.NonTransactioned) && ((executeActionValidation == null) || (executeActionValidation.Value)) &&
                                        (_lastUsedMedium != DataCarrierLoadingMediumEnum.BarcodeAndRfCard))
                                    {
                                        LoadDataCarrierInformation(this, _loadingMedium);
                                    }
                                }
                            }
                            else if (dataCarrierAction.Type == CashDeskServices.DataCarrierActionTypeEnum.OperationMacro)
                            {
                                ProductOperationView[] productOperations = null;
                                if (this.SelectedNode.Tag is DataCarrierView)
                                {
                                    productOperations = DataCarrierServiceManager.MyInstance.GetProductOperationsFromDataCarrierAction(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation,
                                        (DataCarrierView)this.SelectedNode.Tag, dataCarrierAction, attributes);
                                }
                                else if (this.SelectedNode.Tag is DataCarrierApplicationView)
                                {
                                    productOperations = DataCarrierServiceManager.MyInstance.GetProductOperationsFromApplicationAction(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation,
                                        (DataCarrierView)this.SelectedNode.Parent.Tag, (DataCarrierApplicationView)this.SelectedNode.Tag, dataCarrierAction, attributes);
                                }
                                else if (this.SelectedNode.Tag is DataCarrierPermissionView)
                                {
                                    productOperations = DataCarrierServiceManager.MyInstance.GetProductOperationsFromPermissionAction(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation,
                                        (DataCarrierView)this.SelectedNode.Parent.Parent.Tag, (DataCarrierApplicationView)this.SelectedNode.Parent.Tag, (DataCarrierPermissionView)this.SelectedNode.Tag, dataCarrierAction, attributes);
                                }
                                // Cart validation runs only for exactly one non-null operation
                                // that is not a DirectSalesCopy. Other results, including null or
                                // several operations, go straight to OperationsToAdd.
                                if ((productOperations != null) && (productOperations.Length == 1) && (productOperations[0] != null) && (productOperations[0].Type != ProductOperationTypeEnum.DirectSalesCopy))
                                {
                                    ValidationView addOperationToCartValidation = TransactionServiceManager.MyInstance.ValidateProductOperation(_context.Login, _context.Shift, _context.Transaction,
                                        productOperations[0]);
                                    HelperClass.ShowValidationViewMessage(this, addOperationToCartValidation);
                                    if ((addOperationToCartValidation != null) && (addOperationToCartValidation.Value == false))
                                    {
                                        // A failed validation with no dialog to reopen ends the
                                        // action; with a dialog, the loop shows it again.
                                        if ((controlBack == null) && (windowManager == null) && (permissionManager == null))
                                            return (result);
                                        showDialog = true;
                                    }
                                }
                                if (!showDialog)
                                {
                                    this.Cursor = System.Windows.Forms.Cursors.Default;
                                    // OperationsToAdd is set before the close request, so the code
                                    // that handles the close can read it together with
                                    // DialogResult OK.
                                    _operationsToAdd = productOperations;
                                    this.DialogResult = System.Windows.Forms.DialogResult.OK;
                                    this.OnCloseWindowRequired(EventArgs.Empty);
                                }
                            }
                        }
                        // The list picker control and its manager are created for each action.
                        // They are disposed once the action is done or the picker is cancelled.
                        if (listDataControlManager != null)
                            listDataControlManager.Dispose();
                        if (controlBack != null)
                            controlBack.Dispose();
                        break;
                    case ActionPadActionEnum.EjectMedium:
                        // On a successful eject, the tree is rebuilt from a new read, and the
                        // error path returns without touching it.
                        validation = DataCarrierServiceManager.MyInstance.EjectDataCarrier();
                        HelperClass.ShowValidationViewMessage(this, validation);
                        if ((validation != null) && (!validation.Value))
                            return (result);
                        LoadDataCarrierInformation(this, _loadingMedium);
                        break;
                }
                return (result);
            }
            finally
            {
                if (windowManager != null)
                    windowManager.Dispose();
                if (permissionManager != null)
                    permissionManager.Dispose();
                this.Cursor = cursor;
                if (TraceHelper.UseMethodCallTracking)
                    TraceHelper.TraceMethodLeft(MethodInfo.GetCurrentMethod(), actionInfo.Action.ToString());
            }
        }

        /// <summary>
        /// Gets the report document associate with a report view.
        /// </summary>
        /// <param name="report">The report view.</param>
        /// <returns></returns>
        public override CrystalDecisions.CrystalReports.Engine.ReportDocument GetReportDocument(OneToOneRelationStruct report)
        {
            // Returns null, with no UseReport call, when the selected node's level or its parent
            // chain does not match any branch.
            var cursor = this.Cursor;
            this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
            CrystalDecisions.CrystalReports.Engine.ReportDocument result = null;
            // The report is fetched for the same level that SelectedNode used to list it, and the
            // returned document is then registered with UseReport.
            if (this.SelectedNode.Tag is DataCarrierView)
            {
                var dataCarrierView = (DataCarrierView)this.SelectedNode.Tag;
                result = DataCarrierServiceManager.MyInstance.GetDataCarrierReportDocument(_context.Login, _context.Shift,
                    _context.Transaction, _context.ProductOperation, dataCarrierView, (ReportView)report.RelatedObject);
                ReportServiceManager.MyInstance.UseReport(result);
            }
            else if ((this.SelectedNode.Tag is DataCarrierApplicationView) && (this.SelectedNode.Parent != null) && (this.SelectedNode.Parent.Tag is DataCarrierView))
            {
                var dataCarrierView = (DataCarrierView)this.SelectedNode.Parent.Tag;
                var applicationView = (DataCarrierApplicationView)this.SelectedNode.Tag;
                result = DataCarrierServiceManager.MyInstance.GetApplicationReportDocument(_context.Login, _context.Shift,
                    _context.Transaction, _context.ProductOperation, dataCarrierView, applicationView, (ReportView)report.RelatedObject);
                ReportServiceManager.MyInstance.UseReport(result);
            }
            else if ((this.SelectedNode.Tag is DataCarrierPermissionView) && (this.SelectedNode.Parent != null) && (this.SelectedNode.Parent.Tag is DataCarrierApplicationView) &&
                (this.SelectedNode.Parent.Parent != null) && (this.SelectedNode.Parent.Parent.Tag is DataCarrierView))
            {
                var dataCarrierView = (DataCarrierView)this.SelectedNode.Parent.Parent.Tag;
                var applicationView = (DataCarrierApplicationView)this.SelectedNode.Parent.Tag;
                var permissionView = (DataCarrierPermissionView)this.SelectedNode.Tag;
                result = DataCarrierServiceManager.MyInstance.GetPermissionReportDocument(_context.Login, _context.Shift,
                    _context.Transaction, _context.ProductOperation, dataCarrierView, applicationView, permissionView, (ReportView)report.RelatedObject);
                ReportServiceManager.MyInstance.UseReport(result);
            }
            this.Cursor = cursor;
            return (result);
        }

        /// <summary>
        /// Gets the linked report document associate with an event.
        /// </summary>
        /// <param name="e">The event to generate the report.</param>
        /// <returns></returns>
        public override CrystalDecisions.CrystalReports.Engine.ReportDocument GetLinkedReportDocument(HyperLinkClickEventArgs e)
        {
            var cursor = this.Cursor;
            this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
            // Linked reports depend only on the login, shift and click arguments, not on the
            // selected node.
            CrystalDecisions.CrystalReports.Engine.ReportDocument result = DataCarrierServiceManager.MyInstance.GetLinkedReportDocument(_context.Login, _context.Shift, e);
            ReportServiceManager.MyInstance.UseReport(result);
            this.Cursor = cursor;
            return (result);
        }

        /// <summary>
        /// Force to read the information inside a data carrier.
        /// </summary>
        /// <param name="availableMediaWindowManager"></param>
        /// <param name="medium">The source to read the data carrier.</param>
        /// <returns></returns>
        public override bool LoadDataCarrierInformation(IWindowManager availableMediaWindowManager, DataCarrierLoadingMediumEnum medium)
        {
            // Returns the cancel flag, so true means nothing was rebuilt. The wait cursor is
            // replaced by the default cursor at the end, not by the previous cursor.
            this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
            // Reloads after actions use RfCard, unless this read asked for BarcodeAndRfCard, in
            // which case that medium is kept.
            _loadingMedium = DataCarrierLoadingMediumEnum.RfCard;
            if (medium == DataCarrierLoadingMediumEnum.BarcodeAndRfCard)
                _loadingMedium = DataCarrierLoadingMediumEnum.BarcodeAndRfCard;
            bool cancel;
            var readDataCarrierEx = DataCarrierHelperClass.ReadDataCarrier(availableMediaWindowManager, medium, _context, out cancel);
            _dataCarrierView = readDataCarrierEx == null ? null : readDataCarrierEx.DataCarrier;
            _lastUsedMedium = medium;
            // A non-blank error message from the read forces cancel and is shown as a failed
            // validation, and the tree keeps its previous content.
            if ((readDataCarrierEx != null) && (string.IsNullOrWhiteSpace(readDataCarrierEx.ErrorMessage) == false))
            {
                cancel = true;
                HelperClass.ShowValidationViewMessage(this, new ValidationView(false, readDataCarrierEx.ErrorMessage));
            }
            if (cancel == false)
            {
                _permissionsCount = 0;
                _rootNode = null;
                // The previous selection is kept so it can be matched by Id in the new tree.
                // Setting null through the setter also clears the reports and recomputes the pad.
                var currentSelectedNode = this.SelectedNode;
                SelectedNode = null;
                // When the first read found no carrier, it is retried once with BarcodeAndRfCard,
                // and _lastUsedMedium records that medium.
                if ((_dataCarrierView == null) && (medium != DataCarrierLoadingMediumEnum.BarcodeAndRfCard))
                {
                    readDataCarrierEx = DataCarrierHelperClass.ReadDataCarrier(availableMediaWindowManager, DataCarrierLoadingMediumEnum.BarcodeAndRfCard, _context, out cancel);
                    _dataCarrierView = readDataCarrierEx == null ? null : readDataCarrierEx.DataCarrier;
                    _lastUsedMedium = DataCarrierLoadingMediumEnum.BarcodeAndRfCard;
                }
                System.Windows.Forms.TreeNode applicationNodeToSelect = null;
                System.Windows.Forms.TreeNode permissionNodeToSelect = null;
                if ((!cancel) && (_dataCarrierView != null))
                {
                    _rootNode = new System.Windows.Forms.TreeNode(_dataCarrierView.StringRepresentation);
                    this.RootNode.Tag = _dataCarrierView;
                    if (_dataCarrierView.Image != null)
                    {
                        if (_nodeImageList == null)
                            _nodeImageList = new System.Windows.Forms.ImageList();
                        _nodeImageList.Images.Add(_dataCarrierView.Id, _dataCarrierView.Image);
                        this.RootNode.ImageKey = _dataCarrierView.Id;
                    }
                    var applications = DataCarrierServiceManager.MyInstance.GetApplications(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, _dataCarrierView);
                    if ((applications != null) && (applications.Length > 0))
                    {
                        Array.ForEach(applications, (delegate(DataCarrierApplicationView applicationView)
                        {
                            if (applicationView != null)
                            {
                                var newApplicationNode = this.RootNode.Nodes.Add(applicationView.StringRepresentation);
                                newApplicationNode.Tag = applicationView;
                                if (applicationView.Image != null)
                                {
                                    if (_nodeImageList == null)
                                        _nodeImageList = new System.Windows.Forms.ImageList();
                                    _nodeImageList.Images.Add(applicationView.Id, applicationView.Image);
                                    newApplicationNode.ImageKey = applicationView.Id;
                                }
                                // The first application becomes the candidate, and a later one
                                // whose Id matches the previously selected application replaces
                                // it. For example, if application B was selected before, B is
                                // chosen again even when A comes first.
                                if ((applicationNodeToSelect == null) || ((currentSelectedNode != null) && (currentSelectedNode.Tag is DataCarrierApplicationView) &&
                                    (((DataCarrierApplicationView)currentSelectedNode.Tag).Id == applicationView.Id)))
                                {
                                    applicationNodeToSelect = newApplicationNode;
                                }
                                var permissions = DataCarrierServiceManager.MyInstance.GetPermissions(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation, _dataCarrierView, applicationView);
                                if ((permissions != null) && (permissions.Length > 0))
                                {
                                    Array.ForEach(permissions, (delegate(DataCarrierPermissionView permissionView)
                                    {
                                        if (permissionView != null)
                                        {
                                            var newPermissionNode = newApplicationNode.Nodes.Add(permissionView.StringRepresentation);
                                            newPermissionNode.Tag = permissionView;
                                            if (permissionView.Image != null)
                                            {
                                                if (_nodeImageList == null)
                                                    _nodeImageList = new System.Windows.Forms.ImageList();
                                                _nodeImageList.Images.Add(permissionView.Id, permissionView.Image);
                                                newPermissionNode.ImageKey = permissionView.Id;
                                            }
                                            // The same rule applies to permissions across all
                                            // applications. Because the first permission is always
                                            // a candidate, a carrier with any permission prefers a
                                            // permission node below.
                                            if ((permissionNodeToSelect == null) || ((currentSelectedNode != null) && (currentSelectedNode.Tag is DataCarrierPermissionView) && (((DataCarrierPermissionView)currentSelectedNode.Tag).Id == permissionView.Id)))
                                            {
                                                permissionNodeToSelect = newPermissionNode;
                                            }
                                            _permissionsCount++;
                                        }
                                    }));
                                }
                            }
                        }));
                    }
                }
                // The header is cleared and RootNode listeners are notified before the selection
                // is set, so the new tree is in place when the selection events fire.
                this.ControlHeader = string.Empty;
                this.OnPropertyChanged(new PropertyChangedEventArgs("RootNode"));
                if (permissionNodeToSelect != null)
                {
                    this.SelectedNode = permissionNodeToSelect;
                }
                else if (applicationNodeToSelect != null)
                {
                    this.SelectedNode = applicationNodeToSelect;
                }
                else
                {
                    this.SelectedNode = this.RootNode;
                }
                // A permission selection is kept only if its parent's text matches the chosen
                // application node's text. For example, if the first permission is under
                // application A while application B matched by Id, the selection falls back to the
                // root.
                if ((this.SelectedNode == null) || ((this.SelectedNode != applicationNodeToSelect) && ((this.SelectedNode.Parent == null) || (this.SelectedNode.Parent.Text != applicationNodeToSelect.Text))))
                    this.SelectedNode = this.RootNode;
            }
            this.Cursor = System.Windows.Forms.Cursors.Default;
            return (cancel);
        }

        private void UpdateDataCarrierViewPad()
        {
            // Without a pad definition, both _actions and the pad stay as they are.
            if (string.IsNullOrEmpty(_actionPadString))
                return;
            // _actions is cleared first, so it only ever holds the actions of the current node.
            // With duplicate Ids, the last action in the list is the one kept.
            _actions.Clear();
            DataCarrierActionView[] dataCarrierActions = null;
            if ((this.SelectedNode != null) && (this.SelectedNode.Tag is DataCarrierView))
            {
                dataCarrierActions = DataCarrierServiceManager.MyInstance.GetDataCarrierActions(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation,
                    (DataCarrierView)this.SelectedNode.Tag);
            }
            else if ((this.SelectedNode != null) && (this.SelectedNode.Tag is DataCarrierApplicationView) && (this.SelectedNode.Parent != null) && (this.SelectedNode.Parent.Tag is DataCarrierView))
            {
                dataCarrierActions = DataCarrierServiceManager.MyInstance.GetApplicationActions(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation,
                    (DataCarrierView)this.SelectedNode.Parent.Tag, (DataCarrierApplicationView)this.SelectedNode.Tag);
            }
            else if ((this.SelectedNode != null) && (this.SelectedNode.Tag is DataCarrierPermissionView) && (this.SelectedNode.Parent != null) && (this.SelectedNode.Parent.Tag is DataCarrierApplicationView) &&
                (this.SelectedNode.Parent.Parent != null) && (this.SelectedNode.Parent.Parent.Tag is DataCarrierView))
            {
                dataCarrierActions = DataCarrierServiceManager.MyInstance.GetPermissionActions(_context.Login, _context.Shift, _context.Transaction, _context.ProductOperation,
                    (DataCarrierView)this.SelectedNode.Parent.Parent.Tag, (DataCarrierApplicationView)this.SelectedNode.Parent.Tag, (DataCarrierPermissionView)this.SelectedNode.Tag);
            }
            if ((dataCarrierActions != null) && (dataCarrierActions.Length > 0))
            {
                Array.ForEach(dataCarrierActions, (delegate(DataCarrierActionView action) { _actions[action.Id] = action; }));
            }
            // The pad is built from the definition and the node's actions. When no node matches,
            // dataCarrierActions is null and the pad is still computed.
            HelperClass.ComputesActionPad(_context == null || _context.Login == null ? null : _context.Login.GetServicesLogin(), _actionPadString, dataCarrierActions, this.DataCarrierViewPad);
            // The start panel is captured right after computing, before any panel navigation.
            _actionPadStartPanel = this.DataCarrierViewPad.CurrentPanel;
            HelperClass.UpdateActionPadButtonsGeneric(_context == null ? null : _context.Login, this, this.DataCarrierViewPad);
            this.OnPropertyChanged(new PropertyChangedEventArgs("DataCarrierViewPad"));
        }

        /// <summary>
        /// Lets other code raise this window's secondary window request through this manager.
        /// </summary>
        internal void ShowSecondaryWindow(SecondaryWindowEventArgs e)
        {
            this.OnSecondaryWindowRequired(e);
        }

        /// <summary>
        /// Text numbers within _cLocalizationDomain, resolved by FindMessage: the title and
        /// definition texts, and the parts of the confirmation question.
        /// </summary>
        private enum LocalizationEnum : int
        {
            TitleText = 0,
            ControlHeaderText = 1,
            DefinitionText = 2,
            ConfirmAction = 3,
            Action = 4,
            DataCarrier = 5,
            Application = 6,
            Permission = 7,
        }
    }
}

/*
 * Hosts a PropertySheetControl in a secondary window and binds it to one or more storable objects.
 * It mirrors the control's state into the window: title text, header icon and definition,
 * validation buttons, and the Apply and SaveAllowed flags of the Manager. The UserControl setter
 * ties these together: it unhooks the old control, rebuilds the preview and print drop-down menus
 * from the control's additional reports, binds the objects, picks the buttons, hooks events and
 * replays the state handlers once. The toolbar preview and print buttons run either the report
 * sheet or a chosen additional report, and each preview window is tracked in a list so it is
 * disposed with this form. On closing, the validation layout decides whether changes are saved,
 * asked about, or dropped by calling Retrieve on the bound objects.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms.Properties;

namespace TorvoZo.Windows.Forms
{
    using Resources = TorvoZo.Windows.Forms.Properties.Resources;

    /// <summary>
    /// Secondary window whose content must be a PropertySheetControl; assigning any other user
    /// control leaves the window with no control at all.
    /// </summary>
    public class PropertySheetForm : SecondaryWindowForm
    {
        /// <summary>
        /// Passes a null array, which the BoundObjects setter ignores, so boundObjects stays null
        /// until a non-empty array is assigned.
        /// </summary>
        public PropertySheetForm() 
            : this((IStorableObject[])null) 
        {
        }

        protected override void OnLoad(EventArgs args)
        {
            base.OnLoad(args);

            // Runs after base loading, when the controls already hold their designer texts; those
            // texts are handed to GetText together with a key.
            this.Localize();
        }

        /// <summary>
        /// Replaces the two default menu item texts and the two toolbar tooltips with the result of
        /// Localization.GetText, giving each its current text and a resource key.
        /// </summary>
        private void Localize() {
            this.dropDownMenuItemPreviewReportSheet.Text = Localization.GetText(
                this.dropDownMenuItemPreviewReportSheet.Text,
                "PropertySheetForm_MenuItemPreviewReportSheet_Text");
            this.dropDownMenuItemPrintReportSheet.Text = Localization.GetText(
                this.dropDownMenuItemPrintReportSheet.Text,
                "PropertySheetForm_MenuItemPrintReportSheet_Text");
            this.toolBarButtonPreview.ToolTipText = Localization.GetText(
                this.toolBarButtonPreview.ToolTipText,
                "PropertySheetForm_ToolBarButtonPreview_ToolTip");
            this.toolBarButtonPrint.ToolTipText = Localization.GetText(
                this.toolBarButtonPrint.ToolTipText,
                "PropertySheetForm_ToolBarButtonPrint_ToolTip");
        }

        /// <summary>
        /// Null until a non-empty array is assigned; a later null or empty assignment leaves the
        /// previous array in place.
        /// </summary>
        private IStorableObject[] boundObjects;
        private System.Windows.Forms.ImageList imageListToolBar;
        private System.Windows.Forms.ToolBar toolBar;
        private System.Windows.Forms.ToolBarButton toolBarButtonPreview;
        private System.Windows.Forms.ToolBarButton toolBarButtonPrint;
        private System.Windows.Forms.ContextMenu dropDownMenuPreviewReport;
        private System.Windows.Forms.MenuItem dropDownMenuItemPreviewReportSheet;
        private System.Windows.Forms.ContextMenu dropDownMenuPrintReport;
        private System.Windows.Forms.MenuItem dropDownMenuItemPrintReportSheet;
        private System.Windows.Forms.Panel panelToolBar;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Holds only what the TypeDisplay property was given; the TypeDisplayChanged handler reads
        /// the control's own TypeDisplay and never updates this field.
        /// </summary>
        private TypeDisplay _typeDisplay;
        /// <summary>
        /// Set by the control's SaveRequired event and cleared on rebinding, on Apply and by
        /// SaveNoLongerRequired; SaveStorableObjects does nothing to the objects while it is false.
        /// </summary>
        private bool _saveIsRequired;
        /// <summary>
        /// Report used by PrintPropertySheet only when the control does not allow its own report
        /// sheet; it also counts as a report source in UpdateGui.
        /// </summary>
        private ReportDocument _report;

        /// <summary>
        /// Static, so it is shared by every PropertySheetForm; item navigation writes this window's
        /// bounds here for whoever handles ItemNavigation.
        /// </summary>
        public static System.Drawing.Rectangle BoundsToRestore;
        /// <summary>
        /// Static and shared like BoundsToRestore; item navigation writes the UniqueId of the
        /// single bound object here.
        /// </summary>
        public static object UniqueIdForNavigation;

        /// <summary>
        /// Wraps the object in a one-element array even when it is null; such an array is
        /// non-empty, so it is accepted, and UpdateGui then leaves the title empty.
        /// </summary>
        public PropertySheetForm(IStorableObject pObject) 
            : this(new IStorableObject[] { pObject }) 
        {
        }

        // from V02.03.06: Store all open report preview forms in a list
        private readonly List<ReportPreviewForm> _openedReportPreviewForms = new List<ReportPreviewForm>();

        /// <summary>
        /// InitializeComponent must run first, because the BoundObjects setter writes to the
        /// toolbar buttons it creates.
        /// </summary>
        public PropertySheetForm(IStorableObject[] pObjects) 
        {
            this.InitializeComponent();
            this.BoundObjects = pObjects;
        }

        // from V02.03.06: Use new BoundObject and simplify overload
        [Obsolete("From V02.03.06: Use constructor PropertySheetForm(IStorableObject[]) instead.")]
        public PropertySheetForm(IStorableObject[] pObjects, ReportDocument pReport)
            :this(pObjects)
        {
            // The ReportSheet setter calls UpdateGui, so the preview and print buttons reflect the
            // report at once.
            this.ReportSheet = pReport;
        }

        /// <summary>
        /// Setter hub that every control change passes through, including PropertySheetControl
        /// assignments and the null set during Dispose.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public override UserControl UserControl
        {
            get
            {
                return base.UserControl;
            }
            set
            {
                // Detach from the control currently shown before replacing it, so the old control
                // stops changing this form's flags and title.
                this.AddRemoveEventHandlers(this.PropertySheetControl, true /* remove */);

                // Any value that is not a PropertySheetControl becomes null, which clears the
                // hosted control instead of showing a foreign one.
                if (value is PropertySheetControl == false)
                {
                    value = null;
                }

                base.UserControl = value;

                var propertySheetControl = this.PropertySheetControl;
                if (propertySheetControl != null)
                {
                    // Menus are rebuilt before binding; InitializeAdditionalReports ends with
                    // UpdateGui, which runs again below once the objects are bound.
                    InitializeAdditionalReports(propertySheetControl.AdditionalReports);

                    // Binds again here because BoundObjects may have been set before any control
                    // existed.
                    propertySheetControl.BindTo(this.BoundObjects);
                    // A read-only sheet offers Close only, or Close and Help when the help path is
                    // non-empty and the file exists; an editable sheet gets OK, Cancel and Apply,
                    // with Help under the same file check.
                    if (propertySheetControl.IsReadOnly)
                    {
                        this.ValidationButtons = ValidationButtonsEnum.ButtonClose;

                        // set help button
                        if ((propertySheetControl.HelpFilePath != null) && (propertySheetControl.HelpFilePath != String.Empty) && (System.IO.File.Exists(propertySheetControl.HelpFilePath)))
                            this.ValidationButtons = ValidationButtonsEnum.ButtonCloseButtonHelp;
                    }
                    else if ((propertySheetControl.HelpFilePath == null) || (propertySheetControl.HelpFilePath == String.Empty) || (!System.IO.File.Exists(propertySheetControl.HelpFilePath)))
                    {
                        // An editable sheet gets OK, Cancel and Apply, plus Help when the help
                        // file exists on disk.
                        this.ValidationButtons = ValidationButtonsEnum.ButtonOKButtonCancelButtonApply;
                    }
                    else
                        this.ValidationButtons = ValidationButtonsEnum.ButtonOKButtonCancelButtonApply | ValidationButtonsEnum.Help;

                    // Events are hooked only after the buttons are chosen and the objects bound,
                    // so those steps do not fire this form's handlers.
                    this.AddRemoveEventHandlers(propertySheetControl, false /* remove */);

                    // Replays the three handlers so the Manager matches the new control. The
                    // mandatory handler sets Apply first, then SaveNoLongerRequired clears
                    // _saveIsRequired, so SaveAllowed always ends up cleared for a freshly hosted
                    // control.
                    this.PropertySheetControl_MandatoryDataFilledChanged(this, EventArgs.Empty);
                    this.PropertySheetControl_TypeDisplayChanged(this, EventArgs.Empty);
                    this.PropertySheetControl_SaveNoLongerRequired(this, EventArgs.Empty);

                    this.UpdateGui();
                }
            }
        }

        /// <summary>
        /// Typed view of UserControl; setting it runs the same setter, so null unhooks the old
        /// control and empties the window.
        /// </summary>
        [System.ComponentModel.DefaultValue(null)]
        public PropertySheetControl PropertySheetControl
        {
            get
            {
                return this.UserControl as PropertySheetControl;
            }
            set
            {
                this.UserControl = value;
            }
        }

        [System.ComponentModel.Browsable(false)]
        public TypeDisplay TypeDisplay
        {
            get
            {
                return this._typeDisplay;
            }
            set
            {
                // The value is stored even without a Manager; it is pushed into the header only
                // when a Manager exists.
                this._typeDisplay = value;

                // Copies icon, singular title, image and glossary definition from the value just
                // stored into the Manager's header.
                if (this.Manager != null)
                {
                    this.Manager.TitleIcon = this.TypeDisplay.Icon;
                    this.Manager.TitleText = this.TypeDisplay.SingularText;
                    this.Manager.DefinitionImage = this.TypeDisplay.Image;
                    this.Manager.DefinitionText = this.TypeDisplay.GlossaryDefinition;
                }
            }
        }

        public IStorableObject[] BoundObjects
        {
            get
            {
                return this.boundObjects;
            }
            set
            {
                // Null or empty input is silently ignored, so the form always keeps at least one
                // bound object once it has had any.
                if (value != null && value.Length != 0)
                {
                    this.boundObjects = value;

                    // Provisional enabling for at most one object; the UpdateGui call below
                    // recomputes both buttons with the stricter rule that a report must also be
                    // available.
                    this.toolBarButtonPreview.Enabled =
                    this.toolBarButtonPrint.Enabled = this.BoundObjects.Length <= 1;

                    if (this.PropertySheetControl != null)
                    {
                        this.PropertySheetControl.BindTo(this.BoundObjects);
                    }

                    // Rebinding drops the pending-save flag without saving; the Manager's
                    // SaveAllowed flag is not recomputed here.
                    this._saveIsRequired = false;
                    this.UpdateGui();

                    if (this.PropertySheetControl != null)
                    {
                        // Focus moves to the first property only after binding and the title
                        // refresh, so it lands in the newly bound data.
                        this.PropertySheetControl.SetFocusOnFirstProperty();
                    }
                }
            }
        }

        /// <summary>
        /// Read-only from outside; it changes only through the control's events, Apply and
        /// rebinding.
        /// </summary>
        public bool SaveIsRequired
        {
            get
            {
                return this._saveIsRequired;
            }
        }

        // from V02.03.06: Report must be implemented in PropertySheet property
        [Obsolete("From V02.03.06: Implement 'AllowReportSheet' property and 'GetReportSheet()' method from PropertySheetControl property instead, because report is directly managed on PropertySheetControl.")]
        public ReportDocument ReportSheet 
        {
            get
            {
                return this._report;
            }
            set
            {
                // Stored even when a PropertySheetControl that allows its own report sheet exists;
                // in that case PrintPropertySheet prefers the control's report.
                this._report = value;
                UpdateGui();
            }
        }
        
        /// <summary>
        /// Raised with each new report preview window just before it is shown.
        /// </summary>
        public event EventHandler<FormOpenEventArgs> FormOpening;

        protected virtual void OnRaiseFormOpening(FormOpenEventArgs e)
        {
            // Copies the delegate first, so the null check and the call use the same invocation
            // list.
            EventHandler<FormOpenEventArgs> eh = this.FormOpening;
            if (eh != null) 
            {
                eh(this, e); 
            }
        }

        #region local methods

        /// <summary>
        /// Teardown order matters: unhook the control, strip the additional menu items, dispose
        /// every tracked preview, and only then clear the control and the report.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                this.AddRemoveEventHandlers(this.PropertySheetControl, true /* remove */);

                // A null list removes the additional report items and disposes them, and it also
                // calls UpdateGui.
                this.InitializeAdditionalReports(null);
                // from V02.03.06: cleanup report forms on dispose
                foreach (var item in (_openedReportPreviewForms.ToArray()))
                {
                    // Loops over a ToArray copy because ManageReportPreviewForm removes each form
                    // from the list it would otherwise be enumerating.
                    ManageReportPreviewForm(true /* dispose */, item);
                }

                ObjectPadControl.ManageFormFocus(true); // from V02.03.06: also call this method in PropertySheetForms (additionally to all other forms)

                // Goes through the UserControl setter, which unhooks once more and hands null to
                // the base form.
                this.PropertySheetControl = null;
                // The ReportSheet setter calls UpdateGui, which now finds no control and no report
                // and disables both buttons.
                this.ReportSheet = null;
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout: texts, images and positions come from the form's resource file through
        /// ApplyResources. Both fixed report sheet menu items start checked and default, and
        /// toolbar clicks go to toolBar_ButtonClick.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            var resources = new ComponentResourceManager(typeof(PropertySheetForm));
            this.imageListToolBar = new System.Windows.Forms.ImageList(this.components);
            this.toolBar = new System.Windows.Forms.ToolBar();
            this.toolBarButtonPreview = new System.Windows.Forms.ToolBarButton();
            this.toolBarButtonPrint = new System.Windows.Forms.ToolBarButton();
            this.dropDownMenuPreviewReport = new System.Windows.Forms.ContextMenu();
            this.dropDownMenuItemPreviewReportSheet = new System.Windows.Forms.MenuItem();
            this.dropDownMenuPrintReport = new System.Windows.Forms.ContextMenu();
            this.dropDownMenuItemPrintReportSheet = new System.Windows.Forms.MenuItem();
            this.panelToolBar = new System.Windows.Forms.Panel();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
            this.panelHeader.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.panelToolBar.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelGlossaryDefinition
            // 
            resources.ApplyResources(this.labelGlossaryDefinition, "labelGlossaryDefinition");
            // 
            // pictureBoxObjectImage
            // 
            resources.ApplyResources(this.pictureBoxObjectImage, "pictureBoxObjectImage");
            // 
            // panelHeader
            // 
            resources.ApplyResources(this.panelHeader, "panelHeader");
            // 
            // panelMain
            // 
            resources.ApplyResources(this.panelMain, "panelMain");
            // 
            // panelUserControl
            // 
            resources.ApplyResources(this.panelUserControl, "panelUserControl");
            // 
            // imageListToolBar
            // 
            this.imageListToolBar.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListToolBar.ImageStream")));
            this.imageListToolBar.TransparentColor = System.Drawing.Color.Transparent;
            this.imageListToolBar.Images.SetKeyName(0, "");
            this.imageListToolBar.Images.SetKeyName(1, "");
            this.imageListToolBar.Images.SetKeyName(2, "");
            this.imageListToolBar.Images.SetKeyName(3, "");
            this.imageListToolBar.Images.SetKeyName(4, "");
            this.imageListToolBar.Images.SetKeyName(5, "");
            this.imageListToolBar.Images.SetKeyName(6, "");
            this.imageListToolBar.Images.SetKeyName(7, "");
            this.imageListToolBar.Images.SetKeyName(8, "");
            // 
            // toolBar
            // 
            resources.ApplyResources(this.toolBar, "toolBar");
            this.toolBar.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
            this.toolBarButtonPreview,
            this.toolBarButtonPrint});
            this.toolBar.Divider = false;
            this.toolBar.ImageList = this.imageListToolBar;
            this.toolBar.Name = "toolBar";
            this.toolBar.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.toolBar_ButtonClick);
            // 
            // toolBarButtonPreview
            // 
            resources.ApplyResources(this.toolBarButtonPreview, "toolBarButtonPreview");
            this.toolBarButtonPreview.Name = "toolBarButtonPreview";
            // 
            // toolBarButtonPrint
            // 
            resources.ApplyResources(this.toolBarButtonPrint, "toolBarButtonPrint");
            this.toolBarButtonPrint.Name = "toolBarButtonPrint";
            // 
            // dropDownMenuPreviewReport
            // 
            this.dropDownMenuPreviewReport.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.dropDownMenuItemPreviewReportSheet});
            // 
            // dropDownMenuItemPreviewReportSheet
            // 
            this.dropDownMenuItemPreviewReportSheet.Checked = true;
            this.dropDownMenuItemPreviewReportSheet.DefaultItem = true;
            this.dropDownMenuItemPreviewReportSheet.Index = 0;
            this.dropDownMenuItemPreviewReportSheet.RadioCheck = true;
            resources.ApplyResources(this.dropDownMenuItemPreviewReportSheet, "dropDownMenuItemPreviewReportSheet");
            // 
            // dropDownMenuPrintReport
            // 
            this.dropDownMenuPrintReport.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.dropDownMenuItemPrintReportSheet});
            // 
            // dropDownMenuItemPrintReportSheet
            // 
            this.dropDownMenuItemPrintReportSheet.Checked = true;
            this.dropDownMenuItemPrintReportSheet.DefaultItem = true;
            this.dropDownMenuItemPrintReportSheet.Index = 0;
            this.dropDownMenuItemPrintReportSheet.RadioCheck = true;
            resources.ApplyResources(this.dropDownMenuItemPrintReportSheet, "dropDownMenuItemPrintReportSheet");
            // 
            // panelToolBar
            // 
            this.panelToolBar.BackColor = System.Drawing.SystemColors.Control;
            this.panelToolBar.Controls.Add(this.toolBar);
            resources.ApplyResources(this.panelToolBar, "panelToolBar");
            this.panelToolBar.Name = "panelToolBar";
            // 
            // PropertySheetForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.panelToolBar);
            this.Name = "PropertySheetForm";
            this.ShowUserControlHeader = false;
            this.Paint += new System.Windows.Forms.PaintEventHandler(this.FormPropertySheet_Paint);
            this.Controls.SetChildIndex(this.panelToolBar, 0);
            this.Controls.SetChildIndex(this.panelMain, 0);
            this.Controls.SetChildIndex(this.pictureBoxObjectImage, 0);
            this.Controls.SetChildIndex(this.labelGlossaryDefinition, 0);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
            this.panelHeader.ResumeLayout(false);
            this.panelHeader.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.panelToolBar.ResumeLayout(false);
            this.panelToolBar.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        /// <summary>
        /// Null is ignored. Removal creates new delegate instances, which works because delegates
        /// compare equal by target and method; both branches must list the same six events so each
        /// hook has a matching unhook.
        /// </summary>
        private void AddRemoveEventHandlers(PropertySheetControl propertySheet, bool remove)
        {
            if (propertySheet == null) { return; }

            if (remove)
            {
                propertySheet.SaveRequired -= new System.EventHandler(this.PropertySheetControl_SaveRequired);
                propertySheet.SaveNoLongerRequired -= new System.EventHandler(this.PropertySheetControl_SaveNoLongerRequired);
                propertySheet.MandatoryDataFilledChanged -= new System.EventHandler(this.PropertySheetControl_MandatoryDataFilledChanged);
                propertySheet.TypeDisplayChanged -= new System.EventHandler(this.PropertySheetControl_TypeDisplayChanged);
                propertySheet.ParentChanged -= new System.EventHandler(this.PropertySheetControl_ParentChanged);
                propertySheet.ItemNavigation -= this.PropertySheetControl_ItemNavigation;
            }
            else
            {
                propertySheet.SaveRequired += new System.EventHandler(this.PropertySheetControl_SaveRequired);
                propertySheet.SaveNoLongerRequired += new System.EventHandler(this.PropertySheetControl_SaveNoLongerRequired);
                propertySheet.MandatoryDataFilledChanged += new System.EventHandler(this.PropertySheetControl_MandatoryDataFilledChanged);
                propertySheet.TypeDisplayChanged += new System.EventHandler(this.PropertySheetControl_TypeDisplayChanged);
                propertySheet.ParentChanged += new System.EventHandler(this.PropertySheetControl_ParentChanged);
                propertySheet.ItemNavigation += this.PropertySheetControl_ItemNavigation;
            }
        }

        private void UpdateGui()
        {
            // Both buttons are enabled only for exactly one bound object and at least one report
            // source: the control's report sheet, any additional report, or the ReportSheet
            // property.
            var printButtonsEnabled = ((this.BoundObjects != null) && (this.BoundObjects.Length == 1)
                && ((this.PropertySheetControl != null && this.PropertySheetControl.AllowReportSheet)
                    || (this.PropertySheetControl != null && this.PropertySheetControl.AdditionalReports != null && this.PropertySheetControl.AdditionalReports.Count > 0) // Buttons should also be enabled if at least one additional report is available, because than PropertySheetControl can be print even without AllowReportSheet
                    || (this.ReportSheet != null) // V02.03.06: only here for backward compatibility, report is now defined in PropertySheetControl
                ));
            this.toolBarButtonPreview.Enabled =
            this.toolBarButtonPrint.Enabled = printButtonsEnabled;

            string text = String.Empty;
            // Title for one object: its ToString text, unless that text is empty or only the
            // type's full name. For example, if ToString returns "A.B.Item", the UniqueId
            // converted to text is shown instead.
            if (this.BoundObjects != null && this.BoundObjects.Length == 1)
            {
                string boundObject = String.Empty;
                // A null single element leaves the title empty rather than failing.
                if (this.BoundObjects[0] != null)
                {
                    // from V02.03.06: Get unique id anyhow
                    boundObject = this.BoundObjects[0].ToString();
                    // If nothing more than class name available, then take unique id.
                    // StorableObject.ToString() should be overridden by each derived class
                    // (a new object discarded unsaved is retrieved empty: it has none).
                    if (String.IsNullOrEmpty(boundObject) || this.BoundObjects[0].GetType().FullName.CompareTo(boundObject) == 0)
                    {
                        boundObject = Convert.ToString(this.BoundObjects[0].UniqueId);
                    }
                }
                text = boundObject;
            }
            else if (this.BoundObjects != null && this.BoundObjects.Length > 0)
            {
                // For several objects the title is the count plus the Manager's title; for
                // example, three objects with the title "Item" give "3 Item".
                text = this.BoundObjects.Length + " " + ((this.Manager != null) ? this.Manager.TitleText : string.Empty);
            }
            else
            {
                text = String.Empty;
            }
            // A read-only sheet appends the localized read-only text, with a separating space only
            // when there is already text before it.
            if ((this.PropertySheetControl != null) && (this.PropertySheetControl.IsReadOnly))
            {
                if (!string.IsNullOrEmpty(text)) {
                    text += " ";
                }
                text += Localization.GetText(
                    Resources.FormPropertySheet_ReadOnly,
                    "PropertySheetForm_ReadOnly");
            }
            this.Text = text;
        }

        /// <summary>
        /// Only SaveOption.WithQuestion can show a dialog, and only while a save is pending. The
        /// button pressed maps to Yes, No or Cancel; every other path returns DialogResult.None.
        /// </summary>
        public DialogResult SaveStorableObjects(SaveOption option)
        {
            StandardMessageBoxButtons buttonPressed = 0;
            // Moves focus to the toolbar before the save state is examined.
            toolBar.Focus();
            if (this.BoundObjects != null && this.BoundObjects.Length != 0)
            {
                // With nothing pending, no question is asked and neither the save nor the Retrieve
                // branch runs.
                if (_saveIsRequired && option == SaveOption.WithQuestion)
                {
                    // The single-object question is formatted with the first bound object; with
                    // more than one object it is replaced by the save-all text.
                    string questionText = string.Format(Localization.GetText(Resources.FormPropertySheet_Save, 
                                                                             "PropertySheetForm_Save"), BoundObjects[0]);
                    if (this.BoundObjects.Length > 1)
                    {
                        questionText = Localization.GetText(Resources.FormPropertySheet_SaveAll,
                                                            "PropertySheetForm_SaveAll");
                    }
                    string dialogTitle = Localization.GetText(Resources.FormPropertySheet_Inventory, 
                                                              "PropertySheetForm_Inventory");
                    // The Manager's title, when present, overrides the default dialog title.
                    if (Manager != null && Manager.TitleText != null)
                    {
                        dialogTitle = Manager.TitleText;
                    }
                    buttonPressed = StandardMessageBox.Show(this, questionText, dialogTitle, MessageBoxButtons.YesNoCancel,
                                                            MessageBoxIcon.Question, string.Empty);
                }
                // Saves through the Apply path for WithSave, Hierarchically, or a Yes answer;
                // Cancel matches neither branch, so the objects stay untouched.
                if (_saveIsRequired && (option == SaveOption.WithSave || option == SaveOption.Hierarchically || (option == SaveOption.WithQuestion && buttonPressed == StandardMessageBoxButtons.Yes)))
                {
                    this.OnApplyButtonClick(EventArgs.Empty);
                }
                else if (_saveIsRequired && (option == SaveOption.WithoutSave || (option == SaveOption.WithQuestion && buttonPressed == StandardMessageBoxButtons.No)))
                {
                    // Declined changes are dropped by calling Retrieve on every bound object.
                    foreach (var item in BoundObjects)
                    {
                        item.Retrieve();
                    }
                }
            }
            switch (buttonPressed)
            {
                case StandardMessageBoxButtons.Yes:
                    return DialogResult.Yes;
                case StandardMessageBoxButtons.No:
                    return DialogResult.No;
                case StandardMessageBoxButtons.Cancel:
                    return DialogResult.Cancel;
                default:
                    return DialogResult.None;
            }
        }

        /// <summary>
        /// When RestoreStateNeeded is true, focus moves to the first property only if RestoreState
        /// returns true; otherwise focus always moves there.
        /// </summary>
        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);

            // from V02.03.06: also call this method in PropertySheetForms (additionally to all other forms)
            ObjectPadControl.ManageFormFocus(true);

            if (this.PropertySheetControl != null)
            {
                if (this.PropertySheetControl.RestoreStateNeeded? this.PropertySheetControl.RestoreState() : true)
                {
                    this.PropertySheetControl.SetFocusOnFirstProperty();
                }
            }
        }

        /// <summary>
        /// Base handlers run first, so Closing subscribers see the state before any save or
        /// Retrieve.
        /// </summary>
        protected override void OnClosing(CancelEventArgs e)
        {
            base.OnClosing(e);

            // In layouts that combine OK and Apply, closing with DialogResult.OK saves without
            // asking; any other close asks, and a Cancel answer keeps the window open.
            if (this.Manager != null && (this.Manager.ValidationLayout == ValidationLayoutEnum.ButtonApplyButtonOKButtonCancel
                || this.Manager.ValidationLayout == ValidationLayoutEnum.Button2OK2ApplyButton2Cancel
                || this.Manager.ValidationLayout == ValidationLayoutEnum.Button3OK3ApplyButton3Cancel
                || this.Manager.ValidationLayout == ValidationLayoutEnum.Button4OK4ApplyButton4Cancel
                ))
            {
                SaveOption option = SaveOption.WithQuestion;
                if (this.DialogResult == DialogResult.OK)
                {
                    option = SaveOption.WithSave;
                }

                DialogResult saveResult = this.SaveStorableObjects(option);
                if (option == SaveOption.WithQuestion && saveResult == DialogResult.Cancel)
                {
                    e.Cancel = true;
                }
            }
            else
            {
                // In all other layouts, or without a Manager, the close is forced to Cancel and
                // pending changes are dropped with Retrieve.
                this.DialogResult = DialogResult.Cancel;
                this.SaveStorableObjects(SaveOption.WithoutSave);
            }
        }

        protected override void OnHelpButtonClick(EventArgs e)
        {
            // Starts a process with the control's help file path as FileName; disposing the
            // Process object afterwards releases only the handle, not the started program.
            using (System.Diagnostics.Process helpProcess = new System.Diagnostics.Process())
            {
                helpProcess.StartInfo.FileName = this.PropertySheetControl.HelpFilePath;
                helpProcess.StartInfo.CreateNoWindow = true;
                helpProcess.Start();
            }

            base.OnHelpButtonClick(e);
        }

        protected override void OnApplyButtonClick(EventArgs e)
        {
            // Saves through the control, then clears the pending flag and the Manager's
            // SaveAllowed flag, and refreshes the title, before the base handling runs.
            this.PropertySheetControl.SaveBoundObjects();
            this.PropertySheetControl_SaveNoLongerRequired(this, e);
            this.UpdateGui();

            base.OnApplyButtonClick(e);
        }

        /// <summary>
        /// Sets the pending flag; SaveAllowed is granted only while Apply is also available, the
        /// same rule the mandatory-data handler applies.
        /// </summary>
        private void PropertySheetControl_SaveRequired(object sender, EventArgs e)
        {
            this._saveIsRequired = true;
            if (this.Manager != null)
            {
                if ((this.Manager.AvailableActions & EnabledActionsEnum.Apply) != 0 && this.SaveIsRequired)
                {
                    this.Manager.AvailableActions |= EnabledActionsEnum.SaveAllowed;
                }
                else
                {
                    this.Manager.AvailableActions &= (~EnabledActionsEnum.SaveAllowed);
                }
            }
        }

        /// <summary>
        /// Clears the pending flag, which with the shared rule below always clears SaveAllowed too.
        /// </summary>
        private void PropertySheetControl_SaveNoLongerRequired(object sender, EventArgs e)
        {
            this._saveIsRequired = false;
            if (this.Manager != null)
            {
                if ((this.Manager.AvailableActions & EnabledActionsEnum.Apply) != 0 && this.SaveIsRequired)
                {
                    this.Manager.AvailableActions |= EnabledActionsEnum.SaveAllowed;
                }
                else
                {
                    this.Manager.AvailableActions &= (~EnabledActionsEnum.SaveAllowed);
                }
            }
        }

        #region ToolBar methods

        /// <summary>
        /// Uses the first checked item of the button's drop-down. A checked item carrying an
        /// additional report is run as if it were clicked; otherwise the report sheet is previewed
        /// or printed, which also covers buttons without a drop-down.
        /// </summary>
        private void toolBar_ButtonClick(object sender, ToolBarButtonClickEventArgs e)
        {
            if (e.Button == this.toolBarButtonPreview || e.Button == this.toolBarButtonPrint)
            {
                MenuItem defaultItem = null;
                if (e.Button.DropDownMenu != null)
                {
                    foreach (MenuItem item in e.Button.DropDownMenu.MenuItems)
                    {
                        if (item.Checked)
                        {
                            defaultItem = item;
                            break;
                        }
                    }
                }
                if (defaultItem != null && defaultItem.Tag != null)
                {
                    this.DropDownMenu_Click(defaultItem, EventArgs.Empty);
                }
                else
                {
                    if (e.Button == this.toolBarButtonPreview)
                    {
                        this.PrintPropertySheet(true);
                    }
                    else if (e.Button == this.toolBarButtonPrint)
                    {
                        this.PrintPropertySheet(false);
                    }
                }
            }
        }

        /// <summary>
        /// Radio-checks the item and updates the tooltip of the button whose menu holds it.
        /// withPreview stays true for an item found in neither menu. A null Tag means the report
        /// sheet, while a Tag holds the additional report to run.
        /// </summary>
        private void DropDownMenu_Click(object sender, EventArgs e)
        {
            if (sender is MenuItem)
            {
                MenuItem item = (MenuItem)sender;
                bool withPreview = true;

                this.CheckMenuItem(item);
                if (this.dropDownMenuPreviewReport.MenuItems.Contains(item))
                {
                    this.toolBarButtonPreview.ToolTipText = Localization.GetText(
                        Resources.FormPropertySheet_Preview,
                        "PropertySheetForm_Preview") + " " + item.Text;
                }
                else if (this.dropDownMenuPrintReport.MenuItems.Contains(item))
                {
                    this.toolBarButtonPrint.ToolTipText = Localization.GetText(
                        Resources.FormPropertySheet_Print,
                        "PropertySheetForm_Print") + " " + item.Text;

                    withPreview = false;
                }

                if (item.Tag == null)
                {
                    this.PrintPropertySheet(withPreview);
                }
                else
                {
                    this.PrintAdditionalReport(withPreview, (OneToOneRelationStruct)item.Tag);
                }
            }
        }

        /// <summary>
        /// Clears every sibling in the parent menu before checking this item, so it becomes the
        /// only checked entry that toolBar_ButtonClick will choose.
        /// </summary>
        private void CheckMenuItem(MenuItem menuItem)
        {
            foreach (MenuItem secondMenuItem in menuItem.Parent.MenuItems)
            {
                secondMenuItem.Checked = false;
            }
            menuItem.Checked = true;
        }

        /// <summary>
        /// Takes the control's GetReportSheet result when AllowReportSheet is true, otherwise the
        /// ReportSheet property; with neither report, nothing happens apart from the cursor change.
        /// </summary>
        private void PrintPropertySheet(bool withPreview)
        {
            var currentCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;

            ReportDocument report = null;
            if (this.PropertySheetControl != null && this.PropertySheetControl.AllowReportSheet)
                report = this.PropertySheetControl.GetReportSheet();
            else if (this.ReportSheet != null)
                report = this.ReportSheet;
            if (report != null)
            {
                if (withPreview)
                {
                    // The preview is tracked before it is shown, so it is disposed either when it
                    // closes or when this form is disposed.
                    var propertySheetReportPreview = new ReportPreviewForm(report);
                    ManageReportPreviewForm(false /* dispose */, propertySheetReportPreview);
                    propertySheetReportPreview.WindowState = FormWindowState.Maximized;
                    propertySheetReportPreview.Icon = (this.Manager != null) ? this.Manager.TitleIcon : null;
                    // The window title is the Manager title, when non-empty, followed by " - " and
                    // the localized report sheet text; without a title only the report sheet text
                    // remains.
                    var text = string.Empty;
                    if (this.Manager != null && !string.IsNullOrEmpty(this.Manager.TitleText))
                    {
                        text = this.Manager.TitleText + " - ";
                    }
                    text += Localization.GetText(Resources.FormPropertySheet_ReportSheet, 
                                                 "PropertySheetForm_ReportSheet");
                    propertySheetReportPreview.Text = text;
                    this.OnRaiseFormOpening(new FormOpenEventArgs(propertySheetReportPreview));
                    propertySheetReportPreview.Show();
                }
                else
                {
                    // Prints one copy, uncollated; a start page and end page of 0 make Crystal
                    // Reports print every page.
                    report.PrintToPrinter(1, false, 0, 0);
                }
            }

            // Restores the cursor saved on entry, which may differ from the default.
            this.Cursor = currentCursor;
        }

        // from V02.03.06 take closed forms out of list (otherwise an open item could stay in list, leading to an exception when all opened forms are disposed at PropertySheetForm dispose)
        private void FormReportPreview_FormClosed(object sender, FormClosedEventArgs e)
        {
            // A preview that closes on its own is unhooked, disposed and taken out of the tracking
            // list, so Dispose here will not reach it again.
            if (sender is ReportPreviewForm)
            {
                ReportPreviewForm form = (ReportPreviewForm)sender;
                ManageReportPreviewForm(true /* dispose */, form);
            }
        }

        // from V02.03.06: Centralized logic for dispose and build of report preview form
        private void ManageReportPreviewForm(bool dispose, ReportPreviewForm form)
        {
            // Null is ignored. The dispose branch detaches the handler, hides and disposes the
            // form, and drops it from the list; the other branch attaches the handler and records
            // the form.
            if(form == null) { return; }

            if (dispose)
            {
                form.FormClosed -= FormReportPreview_FormClosed;
                form.Hide();
                form.Dispose();
                if (_openedReportPreviewForms.Contains(form))
                {
                    _openedReportPreviewForms.Remove(form);
                }
            }
            else
            {
                form.FormClosed += FormReportPreview_FormClosed;

                _openedReportPreviewForms.Add(form);
            }
        }

        private void PrintAdditionalReport(bool withPreview, OneToOneRelationStruct report)
        {
            var currentCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;

            // The control decides which document belongs to the chosen report; a null result does
            // nothing.
            ReportDocument rpt = this.PropertySheetControl.GetAdditionalReport(report);
            if (withPreview && rpt != null)
            {
                // This preview is registered in _openedReportPreviewForms, so it is closed when
                // this form is disposed.
                var propertySheetReportPreview = new ReportPreviewForm(rpt);
                ManageReportPreviewForm(false /* dispose */, propertySheetReportPreview);
                propertySheetReportPreview.WindowState = FormWindowState.Maximized;
                propertySheetReportPreview.Icon = (this.Manager != null) ? this.Manager.TitleIcon : null;
                var text = string.Empty;
                if (this.Manager != null && !string.IsNullOrEmpty(this.Manager.TitleText))
                {
                    text = this.Manager.TitleText;
                }
                // Joins the Manager title and the report's own title with " - " only when both are
                // non-empty, e.g. a title "Item" and a report title "Summary" give "Item -
                // Summary".
                if (rpt.SummaryInfo.ReportTitle != null && rpt.SummaryInfo.ReportTitle != string.Empty)
                {
                    if(text != string.Empty)
                    {
                        text += " - ";
                    }
                    text += rpt.SummaryInfo.ReportTitle;
                }
                propertySheetReportPreview.Text = text;
                this.OnRaiseFormOpening(new FormOpenEventArgs(propertySheetReportPreview));
                propertySheetReportPreview.Show();
            }
            else if (rpt != null)
            {
                // Same printer call as the report sheet path: one copy, uncollated, all pages.
                rpt.PrintToPrinter(1, false, 0, 0);
            }

            this.Cursor = currentCursor;
        }

        /// <summary>
        /// Rebuilds both drop-down menus. Every entry except the fixed report sheet item is
        /// removed, unhooked and disposed. The entries are copied to an array first because
        /// removing items while enumerating the live collection would break the enumeration.
        /// </summary>
        private void InitializeAdditionalReports(List<OneToOneRelationStruct> pAdditionalReports)
        {
            // remove old menu items if existing (from V02.03.06: In this case we also have to remove event handlers and call dispose; otherwise memory consumption is growing, if switching objects)
            if (dropDownMenuPreviewReport.MenuItems.Count > 0)
            {
                // no foreach, because we want to remove entries from menu
                var items = new MenuItem[dropDownMenuPreviewReport.MenuItems.Count];
                dropDownMenuPreviewReport.MenuItems.CopyTo(items, 0);

                foreach (MenuItem item in items)
                {
                    if (item != this.dropDownMenuItemPreviewReportSheet)
                    {
                        this.dropDownMenuPreviewReport.MenuItems.Remove(item);
                        item.Click -= DropDownMenu_Click;
                        item.Dispose();
                    }
                }
            }
            if (this.dropDownMenuPrintReport.MenuItems.Count > 0)
            {
                // no foreach, because we want to remove entries from menu
                var items = new MenuItem[dropDownMenuPrintReport.MenuItems.Count];
                dropDownMenuPrintReport.MenuItems.CopyTo(items, 0);
                
                foreach (MenuItem item in items)
                {
                    if (item != this.dropDownMenuItemPrintReportSheet)
                    {
                        this.dropDownMenuPrintReport.MenuItems.Remove(item);
                        item.Click -= DropDownMenu_Click;
                        item.Dispose();
                    }
                }
            }

            // add entries to preview and print menu
            bool defaultItemNecessary = this.PropertySheetControl != null && this.PropertySheetControl.AllowReportSheet;
            // The report sheet item is never removed above, so this block runs only when it is
            // missing; its check, enabled and default state then follow AllowReportSheet.
            if (!this.dropDownMenuPreviewReport.MenuItems.Contains(this.dropDownMenuItemPreviewReportSheet))
            {
                this.dropDownMenuItemPreviewReportSheet.Checked = defaultItemNecessary;
                this.dropDownMenuItemPreviewReportSheet.Enabled = defaultItemNecessary;
                this.dropDownMenuItemPreviewReportSheet.Text = Localization.GetText(Resources.FormPropertySheet_ReportSheet, "PropertySheetForm_ReportSheet");
                this.dropDownMenuItemPreviewReportSheet.DefaultItem = defaultItemNecessary;
                this.dropDownMenuPreviewReport.MenuItems.Add(this.dropDownMenuItemPreviewReportSheet);
            }
            // The tooltip names the report sheet only when it is available; otherwise the first
            // additional report below sets it.
            if (defaultItemNecessary)
            {
                this.toolBarButtonPreview.ToolTipText = Localization.GetText(Resources.FormPropertySheet_Preview, "PropertySheetForm_Preview") + " " + Localization.GetText(Resources.FormPropertySheet_ReportSheet, "PropertySheetForm_ReportSheet");
            }
            if (!this.dropDownMenuPrintReport.MenuItems.Contains(this.dropDownMenuItemPrintReportSheet))
            {
                this.dropDownMenuItemPrintReportSheet.Checked = defaultItemNecessary; 
                this.dropDownMenuItemPrintReportSheet.Enabled = defaultItemNecessary;
                this.dropDownMenuItemPrintReportSheet.Text = Localization.GetText(Resources.FormPropertySheet_ReportSheet, "PropertySheetForm_ReportSheet");
                this.dropDownMenuItemPrintReportSheet.DefaultItem = defaultItemNecessary;
                this.dropDownMenuPrintReport.MenuItems.Add(this.dropDownMenuItemPrintReportSheet);
            }
            if (defaultItemNecessary)
            {
                this.toolBarButtonPrint.ToolTipText = Localization.GetText(Resources.FormPropertySheet_Print, "PropertySheetForm_Print") + " " + Localization.GetText(Resources.FormPropertySheet_ReportSheet, "PropertySheetForm_ReportSheet");
            }

            // build single menu entries if necessary
            if (pAdditionalReports != null && pAdditionalReports.Count > 0)
            {
                // Each additional report gets one preview item and one print item, both carrying
                // the report in Tag so DropDownMenu_Click can run it.
                foreach (var report in pAdditionalReports)
                {
                    MenuItem subItemPrev = new MenuItem(report.DisplayedName);
                    subItemPrev.RadioCheck = true;
                    subItemPrev.Tag = report;
                    subItemPrev.Click += this.DropDownMenu_Click;
                    this.dropDownMenuPreviewReport.MenuItems.Add(subItemPrev);

                    MenuItem subItemPrint = new MenuItem(report.DisplayedName);
                    subItemPrint.RadioCheck = true;
                    subItemPrint.Tag = report;
                    subItemPrint.Click += this.DropDownMenu_Click;
                    this.dropDownMenuPrintReport.MenuItems.Add(subItemPrint);

                    // standard selection if PropertySheetReport is not available
                    if (!defaultItemNecessary)
                    {
                        // Without a report sheet, the first additional report becomes the default,
                        // checked entry. Setting the flag keeps later reports from taking that
                        // role.
                        defaultItemNecessary = true;
                        subItemPrev.DefaultItem = true;
                        subItemPrev.Checked = true;
                        this.toolBarButtonPreview.ToolTipText = Localization.GetText(Resources.FormPropertySheet_Preview, "PropertySheetForm_Preview") + " " + subItemPrev.Text;

                        subItemPrint.DefaultItem = true;
                        subItemPrint.Checked = true;
                        this.toolBarButtonPrint.ToolTipText = Localization.GetText(Resources.FormPropertySheet_Print, "PropertySheetForm_Print") + " " + subItemPrev.Text;
                    }
                }
            }

            // style of button: Should only have a drop down map if more than one entry exist
            if (dropDownMenuPreviewReport.MenuItems == null || dropDownMenuPreviewReport.MenuItems.Count == 1)
            {
                // A push button shows no drop-down menu; Mono refuses a null one.
                this.toolBarButtonPreview.Style = ToolBarButtonStyle.PushButton;
            }
            else
            {
                // A drop-down appears only with more than one entry; for example, the sheet item
                // plus two reports gives three entries and a drop-down button.
                this.toolBarButtonPreview.DropDownMenu = this.dropDownMenuPreviewReport;
                this.toolBarButtonPreview.Style = ToolBarButtonStyle.DropDownButton;
            }

            if (dropDownMenuPrintReport.MenuItems == null || dropDownMenuPrintReport.MenuItems.Count == 1)
            {
                // A push button shows no drop-down menu; Mono refuses a null one.
                this.toolBarButtonPrint.Style = ToolBarButtonStyle.PushButton;
            }
            else
            {
                this.toolBarButtonPrint.DropDownMenu = this.dropDownMenuPrintReport;
                this.toolBarButtonPrint.Style = ToolBarButtonStyle.DropDownButton;
            }

            // Report availability may have changed, so the buttons' enabled state and the title
            // are recomputed.
            this.UpdateGui();
        }
        #endregion

        #endregion

        #region PropertySheetControl methods

        /// <summary>
        /// Apply follows MandatoryDataFilled, and SaveAllowed needs both Apply and a pending save.
        /// For example, filled with nothing pending sets Apply and clears SaveAllowed.
        /// PropertySheetControl must be set whenever a Manager exists.
        /// </summary>
        private void PropertySheetControl_MandatoryDataFilledChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                if (this.PropertySheetControl.MandatoryDataFilled)
                {
                    this.Manager.AvailableActions |= EnabledActionsEnum.Apply;
                }
                else
                {
                    this.Manager.AvailableActions &= (~EnabledActionsEnum.Apply);
                }

                if ((this.Manager.AvailableActions & EnabledActionsEnum.Apply) != 0 && this.SaveIsRequired)
                {
                    this.Manager.AvailableActions |= EnabledActionsEnum.SaveAllowed;
                }
                else
                {
                    this.Manager.AvailableActions &= (~EnabledActionsEnum.SaveAllowed);
                }
            }
        }

        /// <summary>
        /// Copies the control's TypeDisplay into the Manager header, clearing every field when no
        /// control is hosted; _typeDisplay is left unchanged.
        /// </summary>
        private void PropertySheetControl_TypeDisplayChanged(object sender, EventArgs e)
        {
            if (this.Manager != null)
            {
                this.Manager.TitleIcon = (this.PropertySheetControl != null) ? this.PropertySheetControl.TypeDisplay.Icon : null;
                this.Manager.TitleText = (this.PropertySheetControl != null) ? this.PropertySheetControl.TypeDisplay.SingularText : null;
                this.Manager.DefinitionImage = (this.PropertySheetControl != null) ? this.PropertySheetControl.TypeDisplay.Image : null;
                this.Manager.DefinitionText = (this.PropertySheetControl != null) ? this.PropertySheetControl.TypeDisplay.GlossaryDefinition : null;
            }
        }

        /// <summary>
        /// Any parent change of the control detaches all six of this form's handlers from it.
        /// </summary>
        private void PropertySheetControl_ParentChanged(object sender, EventArgs e)
        {
            this.AddRemoveEventHandlers(sender as PropertySheetControl, true /* remove */);
        }

        /// <summary>
        /// Draws a black line one pixel below the toolbar across its width, as a separator, since
        /// the toolbar's own divider is turned off.
        /// </summary>
        private void FormPropertySheet_Paint(object sender, PaintEventArgs e)
        {
            e.Graphics.DrawLine(Pens.Black, toolBar.Left, toolBar.Bottom + 1, toolBar.Right, toolBar.Bottom + 1);
        }

        /// <summary>
        /// Acts only when exactly one object is bound. It records bounds and id in the shared
        /// statics and raises ItemNavigation only for a non-modal form. It then closes through the
        /// first enabled button the layout offers, falling back to Close.
        /// </summary>
        private void PropertySheetControl_ItemNavigation(object sender, EventArgs e)
        {
            if (this.BoundObjects.Length == 1)
            {
                // Event informs listener that this object should be displayed in grid mode
                BoundsToRestore = this.Bounds;
                UniqueIdForNavigation = this.BoundObjects[0].UniqueId;
                if (!this.Modal)
                {
                    if (this.ItemNavigation != null)
                    {
                        this.ItemNavigation(this, EventArgs.Empty);
                    }
                }

                // then, dispose PropertySheetForm depending of remaining manager buttons
                // In contrast to normal dispose, DialogResult must stay empty to avoid Validation
                switch (this.Manager.ValidationLayout)
                {
                    // OK and Cancel layouts close through Cancel.
                    case ValidationLayoutEnum.ButtonOKButtonCancel:
                    case ValidationLayoutEnum.Button1OK1ApplyButton1Cancel:
                        if (this.buttonCancel.Enabled)
                            this.buttonCancel.PerformClick();
                        else
                            this.Close();
                        break;
                    // Close-only and Apply-with-Cancel layouts close through the Close button.
                    case ValidationLayoutEnum.ButtonClose:
                    case ValidationLayoutEnum.Button3ApplyButton3Cancel:
                        if (this.buttonClose.Enabled)
                            this.buttonClose.PerformClick();
                        else
                            this.Close();
                        break;
                    // Layouts with OK and Apply prefer OK, so OnClosing then sees an OK close and
                    // saves without asking.
                    case ValidationLayoutEnum.ButtonApplyButtonOKButtonCancel:
                    case ValidationLayoutEnum.Button2OK2ApplyButton2Cancel:
                    case ValidationLayoutEnum.Button3OK3ApplyButton3Cancel:
                    case ValidationLayoutEnum.Button4OK4ApplyButton4Cancel:
                        if (this.buttonOK.Enabled)
                            this.buttonOK.PerformClick();
                        else if (this.buttonCancel.Enabled)
                            this.buttonCancel.PerformClick();
                        else
                            this.Close();
                        break;
                    // Unlisted layouts simply close, and OnClosing handles the pending changes.
                    default:
                        this.Close();
                        break;
                }
            }
        }

        #endregion

        /// <summary>
        /// Raised only by item navigation on a non-modal form; BoundsToRestore and
        /// UniqueIdForNavigation are written just before it is raised.
        /// </summary>
        public event EventHandler ItemNavigation;

    }
}

/*
 * Edits one Family record, or several at once, in a WinForms property sheet. The sheet covers
 * name, family type and a mailing flag, plus two reference fields and a report of the family's
 * members. The constructor localizes labels, pairs each label with its control, binds the controls
 * to Family properties and loads the family types into a list and a map. BindProperties picks the
 * working object and assigns Family, whose setter hooks PropertyChanged, replays it to fill every
 * control and loads the report. Control events write user edits back into Family, with type
 * selections held back until Load has run. SaveBoundObjects then copies the enabled fields into
 * each bound family and saves it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;
using Item = TorvoZo.Windows.Forms.OneToOneRelationStruct;
using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Services;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;
using Torvozo.Internationalization;

namespace Torvozo.CRMApplication
{
  internal class PropertySheetFamily : Torvozo.Application.PropertySheetControl
  {
    #region enum
    /// <summary>
    /// The values are implicit, so Name is 0 and ExternalRef is 5; FindMessage passes that number
    /// straight through as the message number.
    /// </summary>
    enum LocalizationEnum
        : int
    {
        Name,
        FamilyType,
        Mailing,
        Authorized,
        InternalRef,
        ExternalRef
    }
    #endregion

    #region attributs
    private const int _cLocalizationDomain = 15; // PropertySheetFamily
    private readonly LoginView _login;
    private readonly IWindowManager _windowManagerOwner;
    private string _defaultFamilyName;
    /// <summary>
    /// Maps a family type's ShortView Id to the list item shown in the type selector. It is filled
    /// once in the constructor and read by Family_PropertyChanged to turn a FamilyTypeId into a
    /// selection.
    /// </summary>
    private Dictionary<string, Item> _familyTypes = new Dictionary<string, Item>();
    private Family _family;
    /// <summary>
    /// True from construction until Load runs; while it is true, type selector changes are not
    /// written back to the family.
    /// </summary>
    private bool _firstPresentation = true;
    /// <summary>
    /// The public constructor overwrites this; an instance built through the protected constructor
    /// keeps true.
    /// </summary>
    private readonly bool _isReadOnly = true;
    #endregion

    #region controls
    private System.ComponentModel.IContainer components;
    private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelFamilyType;
    private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelName;
    private TorvoZo.Windows.Forms.MandatoryPanel mandatoryPanelName;
    private System.Windows.Forms.TextBox textBoxName;
    private TorvoZo.Windows.Forms.OneToOneRelation oneToOneRelationFamilyType;
    private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelMailingAllowed;
    private System.Windows.Forms.CheckBox checkBoxMailingAllowed;
    private System.Windows.Forms.TextBox textBoxExternalRef;
    private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelExternalRef;
    private TorvoZo.Windows.Forms.ReportViewerControl controlReportViewerMembers;
    private System.Windows.Forms.TableLayoutPanel tableLayoutPanel;
    private System.Windows.Forms.Panel panelName;
    private System.Windows.Forms.Panel panelMailing;
    private System.Windows.Forms.TextBox textBoxInternalRef;
    private TorvoZo.Windows.Forms.MassEditionLabel massEditionLabelInternalRef;
    #endregion

    #region Constructor
    /// <summary>
    /// Builds the controls only: no localized labels, label pairs, property bindings or type list,
    /// and _login stays null.
    /// </summary>
    protected PropertySheetFamily()
    {
      this.InitializeComponent();
    }

    /// <summary>
    /// allowNavigation goes to the base sheet's AllowItemNavigation. defaultFamilyName is kept for
    /// Load, which applies it only when the bound family has no name.
    /// </summary>
    public PropertySheetFamily(IWindowManager windowManagerOwner, LoginView login, bool isReadOnly, bool allowNavigation, string defaultFamilyName)
      : base(login, FamilyServiceManager.MyInstance, HelperClass.FamilyTypeDisplay)
    {
      this.InitializeComponent();

      // Localized labels are skipped in the designer, which keeps the designer text.
      if (!this.DesignMode)
      {
        this.LoadMessages();
      }

      _login = login;
      _windowManagerOwner = windowManagerOwner;
      _isReadOnly = isReadOnly;
      this.AllowItemNavigation = allowNavigation;
      _defaultFamilyName = defaultFamilyName;

      // Ties each label to its control so the base sheet can handle them as a pair in multi-edit.
      this.SetLabelControls(this.massEditionLabelExternalRef, this.textBoxExternalRef);
      this.SetLabelControls(this.massEditionLabelFamilyType, this.oneToOneRelationFamilyType);
      this.SetLabelControls(this.massEditionLabelInternalRef, this.textBoxInternalRef);
      this.SetLabelControls(this.massEditionLabelMailingAllowed, this.checkBoxMailingAllowed);
      this.SetLabelControls(this.massEditionLabelName, this.textBoxName);

      // The property names must match Family exactly; a misspelt name makes GetProperty return
      // null.
      this.SetControlProperty(this.textBoxExternalRef, typeof(Family).GetProperty("ExternalReference"));
      this.SetControlProperty(this.oneToOneRelationFamilyType, typeof(Family).GetProperty("FamilyTypeId"));
      this.SetControlProperty(this.textBoxInternalRef, typeof(Family).GetProperty("InternalReference"));
      this.SetControlProperty(this.checkBoxMailingAllowed, typeof(Family).GetProperty("MailingAllowed"));
      this.SetControlProperty(this.textBoxName, typeof(Family).GetProperty("Name"));

      // Types are loaded once per sheet and keyed by Id, so a type Family_PropertyChanged can
      // match must be in this list; a duplicate Id keeps only its last item in the map. A null
      // result leaves the list empty.
      List<Item> list = new List<Item>();
      ShortView[] types = FamilyServiceManager.MyInstance.GetListItem(_login, null, FamilyDataListEnum.Default);
      _familyTypes.Clear();
      if (types != null)
      {
        foreach (ShortView type in types)
        {
          Item item = new Item(type, type.StringRepresentation);
          list.Add(item);
          _familyTypes[type.Id] = item;
        }
      }
      // The selector gets every returned item in order, including any repeated Id. The map only
      // holds the last of these, so an earlier duplicate can be shown but never selected from a
      // family's FamilyTypeId.
      this.oneToOneRelationFamilyType.FillValuesList(list.ToArray());
    }

    #endregion

    #region properties

    /// <summary>
    /// All reads and writes go through this property so the PropertyChanged subscription always
    /// follows the object held in _family. Setting null unhooks the old family and clears Tag, but
    /// leaves the controls and report showing the previous values.
    /// </summary>
    private Family Family
    {
      get { return _family; }
      set
      {
        // The old family is unhooked before the swap so a replaced object can no longer push
        // values into these controls.
        if (Family != null)
        {
          Family.PropertyChanged -= new PropertyChangedEventHandler(Family_PropertyChanged);
        }

        _family = value;
        // Tag mirrors the current family and is null when none is bound.
        base.Tag = Family;

        if (Family != null)
        {
          Family.PropertyChanged += new PropertyChangedEventHandler(Family_PropertyChanged);
          // One change event is replayed for every Family property to fill every control from the
          // new object; names with no case in the switch are ignored.
          foreach (System.Reflection.PropertyInfo prop in typeof(Family).GetProperties())
          {
            this.Family_PropertyChanged(this.Family, new PropertyChangedEventArgs(prop.Name));
          }

          // Put crystal report tab.
          ShortView family = FamilyServiceManager.MyInstance.GetShortView(_login, Family.Id);
          // The members report is looked up from the family's short view, so it reflects the
          // stored record rather than unsaved edits.
          this.controlReportViewerMembers.ReportDocument = FamilyServiceManager.MyInstance.GetFamilyMembersReport(_login, family);
        }
      }
    }
    
    #endregion

    #region events
    #region Register Editing Events
    /// <summary>
    /// Copies one Family property into its control. It is called by the family's own change event
    /// and by the Family setter's replay. Only the five names below are handled; a null family
    /// returns at once.
    /// </summary>
    private void Family_PropertyChanged(Object sender, PropertyChangedEventArgs e)
    {
      if (this.Family == null)
      {
        return;
      }

      switch (e.PropertyName)
      {
        case "ExternalReference":
          if (this.Family.ExternalReference == null)
          {
            this.textBoxExternalRef.Text = string.Empty;
          }
          else
          {
            this.textBoxExternalRef.Text = this.Family.ExternalReference; ;
          }

          break;
        case "FamilyTypeId":
          // A type id missing from the list loaded in the constructor shows as no selection
          // instead of throwing on the dictionary lookup.
          if (this.Family.FamilyTypeId == null || !_familyTypes.ContainsKey(this.Family.FamilyTypeId))
          {
            this.oneToOneRelationFamilyType.SelectedObject = null;
          }
          else
          {
            this.oneToOneRelationFamilyType.SelectedObject = _familyTypes[this.Family.FamilyTypeId];
          }

          break;
        case "InternalReference":
          if (this.Family.InternalReference == null)
          {
            this.textBoxInternalRef.Text = string.Empty;
          }
          else
          {
            this.textBoxInternalRef.Text = this.Family.InternalReference;
          }

          break;
        case "MailingAllowed":
          // MailingAllowed is assigned straight to Checked, so it has no null case to map.
          this.checkBoxMailingAllowed.Checked = this.Family.MailingAllowed;

          break;
        case "Name":
          if (this.Family.Name == null)
          {
            this.textBoxName.Text = string.Empty;
          }
          else
          {
            this.textBoxName.Text = this.Family.Name;
          }

          // MandatoryDataCompleted.
          this.SetMandatoryDataFilled(!string.IsNullOrEmpty(this.Family.Name));
          break;
      }
    }
    #endregion
    #endregion

    #region methods
    /// <summary>
    /// Overwrites the designer captions with localized text. Each label gets a colon appended; the
    /// checkbox caption does not.
    /// </summary>
    private void LoadMessages()
    {
        string colon = LocalizedText.Colon;
        
        this.massEditionLabelExternalRef.Text = PropertySheetFamily.FindMessage(LocalizationEnum.ExternalRef) + colon;
        this.massEditionLabelFamilyType.Text = PropertySheetFamily.FindMessage(LocalizationEnum.FamilyType) + colon;
        this.massEditionLabelInternalRef.Text = PropertySheetFamily.FindMessage(LocalizationEnum.InternalRef) + colon;
        this.massEditionLabelMailingAllowed.Text = PropertySheetFamily.FindMessage(LocalizationEnum.Mailing) + colon;
        this.checkBoxMailingAllowed.Text = PropertySheetFamily.FindMessage(LocalizationEnum.Authorized);
        this.massEditionLabelName.Text = PropertySheetFamily.FindMessage(LocalizationEnum.Name) + colon;
    }

    private static string FindMessage(LocalizationEnum localizationNumber)
    {
        // The enum's numeric value is the message number within domain 15, so reordering
        // LocalizationEnum changes which text each label gets.
        return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
    }

    /// <summary>
    /// Returns without saving when no family is bound or the working object is not a Family. With a
    /// single bound object, WorkingObject is that object itself, so each field is copied onto
    /// itself before the save.
    /// </summary>
    public override void SaveBoundObjects()
    {
      if (this.Family == null)
      {
        return;
      }

      // In multi-edit the sheet shows a clone of the first family, and each bound family receives
      // only the fields whose controls are enabled. The references are never copied back, and
      // every bound family is saved even if nothing changed.
      if (this.WorkingObject is Family && this.boundObjects.Count > 0)
      {
        foreach (Family family in this.boundObjects)
        {
          if (this.textBoxName.Enabled)
          {
            // An empty name is copied as is; the mandatory flag set in Family_PropertyChanged is
            // what marks it as missing.
            family.Name = this.Family.Name; // Can be null or empty...
          }

          if (this.oneToOneRelationFamilyType.Enabled)
          {
            family.FamilyTypeId = this.Family.FamilyTypeId;
          }

          if (this.checkBoxMailingAllowed.Enabled)
          {
            family.MailingAllowed = this.Family.MailingAllowed;
          }

          // Saves run in bound order with no catch here, so an exception from one save leaves the
          // later families unsaved.
          family.Save();
        }
      }
    }

    /// <summary>
    /// Requires at least one bound object, and the first must be a Family. Both branches read
    /// boundObjects[0], so an empty list throws here.
    /// </summary>
    protected override void BindProperties()
    {
      // Runs only while no Family is bound yet, so rebinding never swaps the object being edited
      // or adds the keyboard twice.
      if (this.WorkingObject == null || !(this.WorkingObject is Family))
      {
        if (this.boundObjects.Count == 1)
        {
          this.WorkingObject = (IStorableObject)this.boundObjects[0];
        }
        else
        {
          // With several bound objects the edits go to a clone, so none of the originals changes
          // before SaveBoundObjects copies the enabled fields across. With exactly one, that
          // object is edited directly.
          Family _family = (Family)this.boundObjects[0];
          this.WorkingObject = (IStorableObject)_family.Clone();
        }

        this.Family = (Family)this.WorkingObject;

        // Puts the caret in the name box so typing starts there.
        this.textBoxName.Select();
        this.textBoxName.Focus();

        ValidationView onTouchScreen = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
        // With no touch screen answer at all, the keyboard is still added, as on a touch screen.
        if (onTouchScreen == null || onTouchScreen.Value == true)
        {
          // The type selector and report viewer take a keyboard with no argument, while the three
          // text boxes get the pad keyboard.
          this.oneToOneRelationFamilyType.Add();

          this.textBoxExternalRef.Add(PresentationLayerHelper.PadKeyboard);
          this.textBoxInternalRef.Add(PresentationLayerHelper.PadKeyboard);
          this.textBoxName.Add(PresentationLayerHelper.PadKeyboard);
          this.controlReportViewerMembers.Add();
        }
        else
        {
          // Off a touch screen any keyboard attached earlier is removed.
          this.oneToOneRelationFamilyType.Remove();
          this.textBoxExternalRef.Remove();
          this.textBoxInternalRef.Remove();
          this.textBoxName.Remove();
          this.controlReportViewerMembers.Remove();
        }
      }
    }
    #endregion

    #region Accessor
    /// <summary>
    /// Always true, so the sheet is always shown as a modal dialog.
    /// </summary>
    public override bool ShowAsModalDialog
    {
      get { return true; }
    }

    /// <summary>
    /// Returns the flag passed to the constructor.
    /// </summary>
    public override bool IsReadOnly
    {
      get { return _isReadOnly; }
    }
    #endregion

    #region Event Handler

    /// <summary>
    /// The default name only fills an empty name, so an existing name is never replaced. An empty
    /// or null default leaves the box as it is.
    /// </summary>
    private void PropertySheetFamily_Load(object sender, EventArgs e)
    {
      // Cleared before the default name is applied, so later type selections reach the family.
      // Typing the default name raises TextChanged, which copies it into Family.Name.
      _firstPresentation = false;
      // Préselection du nom de famille par défaut.
      if (this.Family != null && string.IsNullOrEmpty(this.Family.Name))
      {
        if (!String.IsNullOrEmpty(_defaultFamilyName))
        {
          this.textBoxName.Text = _defaultFamilyName;
        }
      }
    }
    /// <summary>
    /// Every keystroke is copied to Family.Name. The mandatory marker is refreshed only through
    /// Family_PropertyChanged, so it follows typing only through the family's change event.
    /// </summary>
    private void textBoxName_TextChanged(object sender, EventArgs e)
    {
      if (this.Family != null)
      {
        this.Family.Name = this.textBoxName.Text;
      }
    }
    /// <summary>
    /// Replaying FamilyTypeId in the Family setter changes the selector; before Load, this guard
    /// stops that change from being written back.
    /// </summary>
    private void oneToOneRelationFamilyType_SelectedObjectChanged(object sender, EventArgs e)
    {
      // Changes are ignored until Load has run, so the selection pushed while the family is first
      // shown never writes back to the family.
      if (this.Family == null || _firstPresentation)
      {
        return;
      }

      // Modification of family type only on edit mode
      if (this.oneToOneRelationFamilyType.SelectedObject != null)
      {
        // The selected item wraps a ShortView built in the constructor, so its Id is the family
        // type key; clearing the selection stores a null type.
        this.Family.FamilyTypeId = ((ShortView)(((Item)(this.oneToOneRelationFamilyType.SelectedObject)).RelatedObject)).Id;
      }
      else
      {
        this.Family.FamilyTypeId = null;
      }
    }
    /// <summary>
    /// Unlike the type handler this has no _firstPresentation guard, so the setter's replay writes
    /// the same MailingAllowed value back into the family.
    /// </summary>
    private void checkBoxMailingAllowed_CheckedChanged(object sender, EventArgs e)
    {
      if (this.Family != null)
      {
        this.Family.MailingAllowed = this.checkBoxMailingAllowed.Checked;
      }
    }
    /// <summary>
    /// Resize and Layout both re-run the same mandatory panel update, so the marker follows the
    /// panel whichever event comes first.
    /// </summary>
    private void panelName_Resize(object sender, EventArgs e)
    {
      PresentationLayerHelper.UpdateMandatoryPanelOnResize((Control)sender);
    }

    private void panelName_Layout(object sender, LayoutEventArgs e)
    {
      PresentationLayerHelper.UpdateMandatoryPanelOnResize((Control)sender);
    }

    /// <summary>
    /// Each try block swallows its own exception, so a failure while clearing the report document
    /// still lets the viewer be disposed. The viewer is cleared and disposed only when it holds a
    /// document.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        // The keyboards are detached before the report viewer is torn down.
        this.oneToOneRelationFamilyType.Remove();
        this.textBoxExternalRef.Remove();
        this.textBoxInternalRef.Remove();
        this.textBoxName.Remove();
        this.controlReportViewerMembers.Remove();

        // We do a try catch to prevent from a crystal exception.
        if (this.controlReportViewerMembers.ReportDocument != null)
        {
          try
          {
            this.controlReportViewerMembers.ReportDocument = null;
          }
          catch { }
          try
          {
            this.controlReportViewerMembers.Dispose();
          }
          catch { }
        }

        if (this.Family != null)
        {
          // Unhooks the family so it keeps no reference to this disposed sheet.
          this.Family.PropertyChanged -= this.Family_PropertyChanged;
        }

        if (this.components != null)
        {
          this.components.Dispose();
        }
      }

      base.Dispose(disposing);
    }

    #endregion

    #region Component Designer generated code
    /// <summary>
    /// Lays out a two-column table: the first row is 86 pixels high, with name, type and mailing on
    /// the left and the two references on the right. The members report spans both columns in the
    /// second row. The reference boxes and their labels start disabled, and the type selector has
    /// its browse and edit buttons hidden.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PropertySheetFamily));
      this.massEditionLabelFamilyType = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.massEditionLabelName = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.mandatoryPanelName = new TorvoZo.Windows.Forms.MandatoryPanel();
      this.textBoxName = new System.Windows.Forms.TextBox();
      this.oneToOneRelationFamilyType = new TorvoZo.Windows.Forms.OneToOneRelation();
      this.massEditionLabelMailingAllowed = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.checkBoxMailingAllowed = new System.Windows.Forms.CheckBox();
      this.textBoxExternalRef = new System.Windows.Forms.TextBox();
      this.massEditionLabelExternalRef = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.controlReportViewerMembers = new TorvoZo.Windows.Forms.ReportViewerControl();
      this.tableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
      this.panelName = new System.Windows.Forms.Panel();
      this.panelMailing = new System.Windows.Forms.Panel();
      this.textBoxInternalRef = new System.Windows.Forms.TextBox();
      this.massEditionLabelInternalRef = new TorvoZo.Windows.Forms.MassEditionLabel();
      this.panelUserControl.SuspendLayout();
      this.mandatoryPanelName.SuspendLayout();
      this.tableLayoutPanel.SuspendLayout();
      this.panelName.SuspendLayout();
      this.panelMailing.SuspendLayout();
      this.SuspendLayout();
      // 
      // panelUserControl
      // 
      this.panelUserControl.Controls.Add(this.tableLayoutPanel);
      this.panelUserControl.Size = new System.Drawing.Size(678, 438);
      // 
      // massEditionLabelFamilyType
      // 
      this.massEditionLabelFamilyType.AutoSize = true;
      this.massEditionLabelFamilyType.Location = new System.Drawing.Point(5, 41);
      this.massEditionLabelFamilyType.Name = "massEditionLabelFamilyType";
      this.massEditionLabelFamilyType.Size = new System.Drawing.Size(68, 13);
      this.massEditionLabelFamilyType.TabIndex = 2;
      this.massEditionLabelFamilyType.Text = "Family Type:";
      this.massEditionLabelFamilyType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      // 
      // massEditionLabelName
      // 
      this.massEditionLabelName.AutoSize = true;
      this.massEditionLabelName.Location = new System.Drawing.Point(5, 11);
      this.massEditionLabelName.Name = "massEditionLabelName";
      this.massEditionLabelName.Size = new System.Drawing.Size(38, 13);
      this.massEditionLabelName.TabIndex = 0;
      this.massEditionLabelName.Text = "Name:";
      this.massEditionLabelName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      // 
      // mandatoryPanelName
      // 
      this.mandatoryPanelName.AutoSize = true;
      this.mandatoryPanelName.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
      this.mandatoryPanelName.Controls.Add(this.textBoxName);
      this.mandatoryPanelName.Location = new System.Drawing.Point(113, 6);
      this.mandatoryPanelName.Name = "mandatoryPanelName";
      this.mandatoryPanelName.Padding = new System.Windows.Forms.Padding(2);
      this.mandatoryPanelName.Size = new System.Drawing.Size(223, 25);
      this.mandatoryPanelName.TabIndex = 1;
      // 
      // textBoxName
      // 
      this.textBoxName.Location = new System.Drawing.Point(2, 2);
      this.textBoxName.Margin = new System.Windows.Forms.Padding(0);
      this.textBoxName.Name = "textBoxName";
      this.textBoxName.Size = new System.Drawing.Size(219, 21);
      this.textBoxName.TabIndex = 0;
      this.textBoxName.TextChanged += new System.EventHandler(this.textBoxName_TextChanged);
      // 
      // oneToOneRelationFamilyType
      // 
      this.oneToOneRelationFamilyType.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                  | System.Windows.Forms.AnchorStyles.Right)));
      this.oneToOneRelationFamilyType.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationFamilyType.ButtonBrowseImage")));
      this.oneToOneRelationFamilyType.ButtonBrowseVisible = false;
      this.oneToOneRelationFamilyType.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneRelationFamilyType.ButtonEditImage")));
      this.oneToOneRelationFamilyType.ButtonEditVisible = false;
      this.oneToOneRelationFamilyType.Font = new System.Drawing.Font("Tahoma", 8.25F);
      this.oneToOneRelationFamilyType.Location = new System.Drawing.Point(113, 37);
      this.oneToOneRelationFamilyType.Name = "oneToOneRelationFamilyType";
      this.oneToOneRelationFamilyType.SelectedObject = null;
      this.oneToOneRelationFamilyType.Size = new System.Drawing.Size(223, 21);
      this.oneToOneRelationFamilyType.TabIndex = 3;
      this.oneToOneRelationFamilyType.WithNullObject = false;
      this.oneToOneRelationFamilyType.SelectedObjectChanged += new System.EventHandler(this.oneToOneRelationFamilyType_SelectedObjectChanged);
      // 
      // massEditionLabelMailingAllowed
      // 
      this.massEditionLabelMailingAllowed.AutoSize = true;
      this.massEditionLabelMailingAllowed.Location = new System.Drawing.Point(5, 65);
      this.massEditionLabelMailingAllowed.Name = "massEditionLabelMailingAllowed";
      this.massEditionLabelMailingAllowed.Size = new System.Drawing.Size(43, 13);
      this.massEditionLabelMailingAllowed.TabIndex = 4;
      this.massEditionLabelMailingAllowed.Text = "Mailing:";
      this.massEditionLabelMailingAllowed.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      // 
      // checkBoxMailingAllowed
      // 
      this.checkBoxMailingAllowed.AutoSize = true;
      this.checkBoxMailingAllowed.Location = new System.Drawing.Point(113, 64);
      this.checkBoxMailingAllowed.Name = "checkBoxMailingAllowed";
      this.checkBoxMailingAllowed.Size = new System.Drawing.Size(78, 17);
      this.checkBoxMailingAllowed.TabIndex = 5;
      this.checkBoxMailingAllowed.Text = "Authorized";
      this.checkBoxMailingAllowed.UseVisualStyleBackColor = true;
      this.checkBoxMailingAllowed.CheckedChanged += new System.EventHandler(this.checkBoxMailingAllowed_CheckedChanged);
      // 
      // textBoxExternalRef
      // 
      this.textBoxExternalRef.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                  | System.Windows.Forms.AnchorStyles.Right)));
      this.textBoxExternalRef.Enabled = false;
      this.textBoxExternalRef.Location = new System.Drawing.Point(113, 37);
      this.textBoxExternalRef.Name = "textBoxExternalRef";
      this.textBoxExternalRef.Size = new System.Drawing.Size(219, 21);
      this.textBoxExternalRef.TabIndex = 3;
      // 
      // massEditionLabelExternalRef
      // 
      this.massEditionLabelExternalRef.AutoSize = true;
      this.massEditionLabelExternalRef.Enabled = false;
      this.massEditionLabelExternalRef.Location = new System.Drawing.Point(3, 41);
      this.massEditionLabelExternalRef.Name = "massEditionLabelExternalRef";
      this.massEditionLabelExternalRef.Size = new System.Drawing.Size(104, 13);
      this.massEditionLabelExternalRef.TabIndex = 2;
      this.massEditionLabelExternalRef.Text = "External Reference:";
      this.massEditionLabelExternalRef.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      // 
      // controlReportViewerMembers
      // 
      this.tableLayoutPanel.SetColumnSpan(this.controlReportViewerMembers, 2);
      this.controlReportViewerMembers.Cursor = System.Windows.Forms.Cursors.Default;
      this.controlReportViewerMembers.Dock = System.Windows.Forms.DockStyle.Fill;
      this.controlReportViewerMembers.Location = new System.Drawing.Point(3, 89);
      this.controlReportViewerMembers.Name = "controlReportViewerMembers";
      this.controlReportViewerMembers.ReportDocument = null;
      this.controlReportViewerMembers.Size = new System.Drawing.Size(672, 346);
      this.controlReportViewerMembers.TabIndex = 2;
      // 
      // tableLayoutPanel
      // 
      this.tableLayoutPanel.ColumnCount = 2;
      this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
      this.tableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50F));
      this.tableLayoutPanel.Controls.Add(this.controlReportViewerMembers, 0, 1);
      this.tableLayoutPanel.Controls.Add(this.panelName, 0, 0);
      this.tableLayoutPanel.Controls.Add(this.panelMailing, 1, 0);
      this.tableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
      this.tableLayoutPanel.Location = new System.Drawing.Point(0, 0);
      this.tableLayoutPanel.Name = "tableLayoutPanel";
      this.tableLayoutPanel.RowCount = 2;
      this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 86F));
      this.tableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 289F));
      this.tableLayoutPanel.Size = new System.Drawing.Size(678, 438);
      this.tableLayoutPanel.TabIndex = 23;
      // 
      // panelName
      // 
      this.panelName.Controls.Add(this.oneToOneRelationFamilyType);
      this.panelName.Controls.Add(this.mandatoryPanelName);
      this.panelName.Controls.Add(this.checkBoxMailingAllowed);
      this.panelName.Controls.Add(this.massEditionLabelName);
      this.panelName.Controls.Add(this.massEditionLabelMailingAllowed);
      this.panelName.Controls.Add(this.massEditionLabelFamilyType);
      this.panelName.Dock = System.Windows.Forms.DockStyle.Fill;
      this.panelName.Location = new System.Drawing.Point(0, 0);
      this.panelName.Margin = new System.Windows.Forms.Padding(0);
      this.panelName.Name = "panelName";
      this.panelName.Size = new System.Drawing.Size(339, 86);
      this.panelName.TabIndex = 0;
      this.panelName.Layout += new System.Windows.Forms.LayoutEventHandler(this.panelName_Layout);
      this.panelName.Resize += new System.EventHandler(this.panelName_Resize);
      // 
      // panelMailing
      // 
      this.panelMailing.Controls.Add(this.textBoxInternalRef);
      this.panelMailing.Controls.Add(this.textBoxExternalRef);
      this.panelMailing.Controls.Add(this.massEditionLabelInternalRef);
      this.panelMailing.Controls.Add(this.massEditionLabelExternalRef);
      this.panelMailing.Dock = System.Windows.Forms.DockStyle.Fill;
      this.panelMailing.Location = new System.Drawing.Point(339, 0);
      this.panelMailing.Margin = new System.Windows.Forms.Padding(0);
      this.panelMailing.Name = "panelMailing";
      this.panelMailing.Size = new System.Drawing.Size(339, 86);
      this.panelMailing.TabIndex = 1;
      // 
      // textBoxInternalRef
      // 
      this.textBoxInternalRef.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                  | System.Windows.Forms.AnchorStyles.Right)));
      this.textBoxInternalRef.Enabled = false;
      this.textBoxInternalRef.Location = new System.Drawing.Point(113, 8);
      this.textBoxInternalRef.Name = "textBoxInternalRef";
      this.textBoxInternalRef.Size = new System.Drawing.Size(219, 21);
      this.textBoxInternalRef.TabIndex = 1;
      // 
      // massEditionLabelInternalRef
      // 
      this.massEditionLabelInternalRef.AutoSize = true;
      this.massEditionLabelInternalRef.Enabled = false;
      this.massEditionLabelInternalRef.Location = new System.Drawing.Point(3, 11);
      this.massEditionLabelInternalRef.Name = "massEditionLabelInternalRef";
      this.massEditionLabelInternalRef.Size = new System.Drawing.Size(102, 13);
      this.massEditionLabelInternalRef.TabIndex = 0;
      this.massEditionLabelInternalRef.Text = "Internal Reference:";
      this.massEditionLabelInternalRef.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      // 
      // PropertySheetFamily
      // 
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
      this.Name = "PropertySheetFamily";
      this.Size = new System.Drawing.Size(678, 472);
      this.Load += new System.EventHandler(this.PropertySheetFamily_Load);
      this.panelUserControl.ResumeLayout(false);
      this.mandatoryPanelName.ResumeLayout(false);
      this.mandatoryPanelName.PerformLayout();
      this.tableLayoutPanel.ResumeLayout(false);
      this.panelName.ResumeLayout(false);
      this.panelName.PerformLayout();
      this.panelMailing.ResumeLayout(false);
      this.panelMailing.PerformLayout();
      this.ResumeLayout(false);
    }
    #endregion
  }
}

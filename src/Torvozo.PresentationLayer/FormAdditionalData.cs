/*
 * Hosts one step of a multi-step data entry in a dialog driven by an IAdditionalDataWindowManager.
 * The manager's PropertyChanged events swap the step control shown in panelUserControl and rebuild
 * the bottom button row. The buttons, the Enter key and a double-click in a list call back into
 * the manager's GoToBack, GoToNext, FinishProcess and CancelProcess. The manager's EnabledActions
 * flags decide which buttons are visible and enabled. Visible buttons are packed from the right
 * edge into fixed slots, and the glossary label shrinks to end just before the leftmost one.
 */
namespace Torvozo.PresentationLayer {

  using System;
  using System.Collections.Generic;
  using System.ComponentModel;
  using System.Drawing;
  using System.Windows.Forms;

  public class FormAdditionalData : TorvoZo.Windows.Forms.SecondaryWindowForm {

    #region private fields

    /// <summary>
    /// Gap in pixels between the glossary label's right edge and the leftmost bottom control.
    /// </summary>
    private const int _cMargin = 8;

    /// <summary>
    /// Tags become e.g. "FormAdditionalData_Next", combining this prefix with a LocalizedTextEnum
    /// name.
    /// </summary>
    private static string _localizationPrefix = String.Concat(typeof(FormAdditionalData).Name, "_");

    /// <summary>
    /// Designer width of the AutoSize checkbox, taken before localized text can resize it; later
    /// growth is subtracted so the right edge stays put.
    /// </summary>
    private int _initialApplyToAllWidth;

    /// <summary>
    /// Distances from the form's right edge to the left of each slot, in order Cancel, Skip, Next,
    /// Back, checkbox; taken once, so they stay valid after resizing.
    /// </summary>
    private int[] _initialLocations;

    /// <summary>
    /// Right-edge distance of the leftmost placed control; 0 means no layout yet, and the label
    /// width is then left alone.
    /// </summary>
    private int _lastUsedLocation;

    private IAdditionalDataWindowManager _manager;

    private List<IObjectPadWindowManager> _objectPadWindowManagers = new List<IObjectPadWindowManager>();

    /// <summary>
    /// Finish and Ok labels are kept because buttonFinish switches between them depending on
    /// whether Back is shown.
    /// </summary>
    private string _labelFinish = String.Empty;
    private string _labelOk = String.Empty;

    #endregion

    #region nested types

    /// <summary>
    /// Member names are used via ToString as the tag suffix, so renaming one changes its lookup
    /// tag.
    /// </summary>
    private enum LocalizedTextEnum {
      ApplyToAll = 0,
      Back = 1,
      Next = 2,
      Finish = 3,
      Cancel = 4,
      Skip = 5,
      FinishSkip = 6,
      Ok = 7,
    }

    #endregion

    #region private and protected properties

    private static string GetLocalizedText(LocalizedTextEnum localizedText) {
      return GetLocalizedText(localizedText, String.Empty);
    }

    /// <summary>
    /// If the localization source is already disposed, the default is returned instead of throwing;
    /// the one-argument overload defaults to an empty string.
    /// </summary>
    private static string GetLocalizedText(LocalizedTextEnum localizedText, string defaultValue) {
      string tag = _localizationPrefix + localizedText.ToString();
      try {
        return Torvozo.Internationalization.LocalizedText.MyInstance.GetLocalizedText(
          MyLocalization.MdbFileName, tag, null, defaultValue);
      }
      catch(ObjectDisposedException) {
        return defaultValue;
      }
    }

    #endregion
    
    private IContainer components = null;

    #region components
    
    private System.Windows.Forms.Button buttonNext;
    private System.Windows.Forms.Button buttonCancelProcess;
    private System.Windows.Forms.CheckBox checkBoxApplyToAll;
    private System.Windows.Forms.Button buttonBack;
    private System.Windows.Forms.Button buttonFinish;
    private System.Windows.Forms.Button buttonSkip;
    private System.Windows.Forms.Button buttonFinishSkip;

    #endregion

    /// <summary>
    /// Order matters: the checkbox width must be read before LoadMessages changes its text. Setting
    /// Manager replays all properties, and the first layout pass captures _initialLocations from
    /// the designer positions. pManager must not be null, since Manager.Size is read right after.
    /// </summary>
    public FormAdditionalData(IAdditionalDataWindowManager pManager) {
      this.InitializeComponent();
      this.MinimumSize = new Size(500, 250);
      this.checkBoxApplyToAll.ForeColor = Color.White;
      this._initialApplyToAllWidth = this.checkBoxApplyToAll.Width;

      if (!this.DesignMode) {
        this.LoadMessages();
      }
      this.Manager = pManager;

      // Only windows of the standard size are placed at the standard location; others keep the
      // default start position.
      if (this.Manager.Size == PresentationLayerHelper.cStandardWindowSize) {
        this.StartPosition = FormStartPosition.Manual;
        this.Location = PresentationLayerHelper.cStandardWindowLocation;
      }

      this.Manager.ValidationLayout =
        TorvoZo.Windows.Forms.SecondaryWindowForm.
        ValidationLayoutEnum.Standard;

      // Escape clicks buttonCancelProcess, whose designer DialogResult is Ignore, not Cancel.
      this.CancelButton = this.buttonCancelProcess;
    }

    public IAdditionalDataWindowManager Manager {
      get { return this._manager; }
      set {
        if (this.Manager != null) {
          this.Manager.PropertyChanged -= new PropertyChangedEventHandler(this.Manager_PropertyChanged);
          this.Manager.SecondaryWindowRequired -= new TorvoZo.Windows.Forms.SecondaryWindowEventHandler(this.Manager_SecondaryWindowRequired);
        }
        this._manager = value;
        base.Manager = this._manager;
        if (this.Manager != null) {
          this.Manager.SecondaryWindowRequired += new TorvoZo.Windows.Forms.SecondaryWindowEventHandler(this.Manager_SecondaryWindowRequired);
          this.Manager.PropertyChanged += new PropertyChangedEventHandler(this.Manager_PropertyChanged);
          // The replay loads the current step control and lays out the buttons straight away.
          this.Manager_PropertyChanged(this.Manager, new PropertyChangedEventArgs("AllProperties"));
        }
      }
    }
    
    /// <summary>
    /// A close that leaves DialogResult at Cancel is vetoed unless the manager sets
    /// EnabledCancelProcess; any other close passes the form's result to the manager.
    /// </summary>
    protected override void OnClosing(CancelEventArgs e) {
      base.OnClosing(e);
      if (this.DialogResult == DialogResult.Cancel && (this.Manager.EnabledActions & EnabledActions4AdditionalDataWindowEnum.EnabledCancelProcess) != EnabledActions4AdditionalDataWindowEnum.EnabledCancelProcess) {
        e.Cancel = true;
      } else {
        this.Manager.DialogResult = this.DialogResult;
      }
    }
    
    private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e) {
      if (this.Manager == null) {//security if called in Dispose
        return;
      }
      if (e.PropertyName == "AdditionalDataControl" || e.PropertyName == "AllProperties") {
        // The outgoing control is unhooked first: its double-click is detached and its camera
        // stopped, so it no longer drives the form.
        if (this.panelUserControl.Controls.Count > 0) {
          for (int i = 0; i < this.panelUserControl.Controls.Count; i++) {
            if (this.panelUserControl.Controls[i] is ControlListData) {
              ((ControlListData)this.panelUserControl.Controls[i]).SelectByDoubleClick -= new EventHandler(this.FormAdditionalData_SelectByDoubleClick);
            }
            else if (this.panelUserControl.Controls[i] is ControlPictureData) {
              ((ControlPictureData)this.panelUserControl.Controls[i]).StopCamera();
            }
          }
        }
        this.panelUserControl.Controls.Clear();

        // Read fresh on every change; a null control leaves the panel empty.
        Control control = this.Manager.AdditionalDataControl;
        if (control != null) {
          if (control is ControlListData) {
            ((ControlListData)control).SelectByDoubleClick += new EventHandler(this.FormAdditionalData_SelectByDoubleClick);
          }
          else if (control is ControlPictureData) {
            ((ControlPictureData)control).StartCamera();
          }
          // Filling the panel and then selecting and focusing the control sends keyboard input to
          // the new step at once.
          control.Dock = DockStyle.Fill;
          this.panelUserControl.Controls.Add(control);
          if (control.CanSelect) {
            control.Select();
          }
          if (control.CanFocus) {
            control.Focus();
          }
        }
      }
      // Only these changes reach the button layout; a new control alone does not move buttons.
      if (e.PropertyName == "AllProperties" || e.PropertyName == "EnabledActions" || e.PropertyName == "ApplyToAll") {
        this.UpdateMyControlsProperties();
      }
    }
    
    /// <summary>
    /// Requests for a further window go to the shared helper, with this form passed along.
    /// </summary>
    private void Manager_SecondaryWindowRequired(object sender, TorvoZo.Windows.Forms.SecondaryWindowEventArgs e) {
      PresentationLayerHelper.OnSecondaryWindowRequired(this, e);
    }

    /// <summary>
    /// A double-click in a list acts as Next if that button is usable, otherwise as Finish; if
    /// neither is visible and enabled, nothing happens.
    /// </summary>
    private void FormAdditionalData_SelectByDoubleClick(object sender, EventArgs e) {
      if (this.buttonNext.Visible && this.buttonNext.Enabled) {
        this.buttonNext_Click(this.buttonNext, EventArgs.Empty);
      }
      else if (this.buttonFinish.Visible && this.buttonFinish.Enabled) {
        this.buttonFinish_Click(this.buttonFinish, EventArgs.Empty);
      }
    }
    
    private void buttonBack_Click(object sender, EventArgs e) {
      this.Manager.GoToBack();
      // Activated is raised again after each step, so its handlers run as if the window were
      // reactivated.
      this.OnActivated(EventArgs.Empty);
    }
    
    private void buttonNext_Click(object sender, EventArgs e) {
      // The guard is needed because this handler is also called from OnKeyDown and the
      // double-click, not only by real clicks.
      if (this.buttonNext.Visible && this.buttonNext.Enabled) {
        this.GoToNext(false);
      }
    }

    private void buttonSkip_Click(object sender, EventArgs e) {
      if (this.buttonSkip.Visible && this.buttonSkip.Enabled) {
        this.GoToNext(true);
      }
    }
    
    private void buttonCancelProcess_Click(object sender, EventArgs e) {
      // The camera is stopped before the manager cancels, so it does not keep running after the
      // step is abandoned.
      if (this.Manager.AdditionalDataControl is ControlPictureData) {
        ((ControlPictureData)this.Manager.AdditionalDataControl).StopCamera();
      }
      this.Manager.CancelProcess();
      this.Manager.DialogResult = DialogResult.Cancel;
    }
    
    private void buttonFinish_Click(object sender, EventArgs e) {
      if (this.buttonFinish.Visible && this.buttonFinish.Enabled) {
        this.FinishProcess(false);
      }
    }

    private void buttonFinishSkip_Click(object sender, EventArgs e) {
      if (this.buttonFinishSkip.Visible && this.buttonFinishSkip.Enabled) {
        this.FinishProcess(true);
      }
    }
    
    /// <summary>
    /// This handler is wired to Click, so only user clicks push the value; setting Checked in
    /// UpdateMyControlsProperties does not write back.
    /// </summary>
    private void checkBoxApplyToAll_CheckedChanged(object sender, EventArgs e) {
      this.Manager.ApplyToAll = this.checkBoxApplyToAll.Checked;
    }
    
    private void LoadMessages() {
      this.checkBoxApplyToAll.Text = GetLocalizedText(LocalizedTextEnum.ApplyToAll);
      this.buttonBack.Text = GetLocalizedText(LocalizedTextEnum.Back);
      this.buttonNext.Text = GetLocalizedText(LocalizedTextEnum.Next);
      this.buttonCancelProcess.Text = GetLocalizedText(LocalizedTextEnum.Cancel);
      this.buttonFinishSkip.Text = GetLocalizedText(LocalizedTextEnum.FinishSkip);
      this.buttonSkip.Text = GetLocalizedText(LocalizedTextEnum.Skip);
      
      this._labelFinish = GetLocalizedText(LocalizedTextEnum.Finish);
      this._labelOk = GetLocalizedText(LocalizedTextEnum.Ok);
      // Finish starts with its Finish label; UpdateMyControlsProperties may swap it to Ok.
      this.buttonFinish.Text = this._labelFinish;
    }

    protected override void OnKeyDown(KeyEventArgs e) {
      // Enter is consumed whenever a manager exists: it finishes if EnabledText and FinishProcess
      // are both set, otherwise goes next if EnabledText and GoToNext are set, otherwise does
      // nothing. Enter without a manager, and every other key, go to the base form.
      if (e.KeyCode == Keys.Return 
        && this.Manager != null) {
          EnabledActions4AdditionalDataWindowEnum enabledActions = this.Manager.EnabledActions;
          EnabledActions4AdditionalDataWindowEnum finishActions = EnabledActions4AdditionalDataWindowEnum.EnabledText | EnabledActions4AdditionalDataWindowEnum.FinishProcess;
          EnabledActions4AdditionalDataWindowEnum nextActions = EnabledActions4AdditionalDataWindowEnum.EnabledText | EnabledActions4AdditionalDataWindowEnum.GoToNext;
          // For example, flags holding EnabledText, FinishProcess and GoToNext finish; Finish wins
          // over Next.
          if ((enabledActions & finishActions) == finishActions) {
            this.buttonFinish_Click(this, EventArgs.Empty);
          }
          else if ((enabledActions & nextActions) == nextActions) {
            this.buttonNext_Click(this, EventArgs.Empty);
          }
      }
      else {
        base.OnKeyDown(e);
      }
    }

    
    private void GoToNext(bool withSkip) {
      this.Manager.GoToNext(withSkip);
      this.OnActivated(EventArgs.Empty);
    }
    
    private void FinishProcess(bool withSkip) {
      // The camera is stopped before the manager validates, even if validation then fails.
      if (this.Manager.AdditionalDataControl is ControlPictureData) {
        ((ControlPictureData)this.Manager.AdditionalDataControl).StopCamera();
      }
      // On failure the form stays open and focus returns to the step control so the user can
      // correct it.
      if (this.Manager.FinishProcess(withSkip)) {
        this.Manager.DialogResult = DialogResult.OK;
        this.Close();
      }
      else {
        //non validation - do again from first control
        this.panelUserControl.Controls[0].Select();
        this.panelUserControl.Controls[0].Focus();
        return;
      }
    }

    /// <summary>
    /// Rebuilds the button row from EnabledActions. Visible groups take slots from the right in the
    /// order Cancel, Skip / Skip &amp; Finish, Next / Finish, Back, checkbox, and absent groups
    /// leave no gap. Example with the designer positions (Left 506, 425, 344, 263, 178): with no
    /// skip option, Next/Finish moves to 425 and Back to 344. Every position also shifts by any
    /// change in form width.
    /// </summary>
    private void UpdateMyControlsProperties() {
      if (this._initialLocations == null) {
        // Offsets are measured from the right edge because the buttons are anchored Bottom|Right.
        this._initialLocations = new int[]{
          this.Width - this.buttonCancelProcess.Left, this.Width - this.buttonSkip.Left, this.Width - this.buttonNext.Left, this.Width - this.buttonBack.Left, this.Width - this.checkBoxApplyToAll.Left  };
      }
      if (this.Manager == null) {
        return;
      }
      this.ValidationButtons = ValidationButtonsEnum.None;
      
      EnabledActions4AdditionalDataWindowEnum enabledActions = this.Manager.EnabledActions;
      // AllowNavigation gates whether Back and Next are shown, and AllowSkipping gates the two
      // skip buttons.
      bool goToNextAvailable = (enabledActions & EnabledActions4AdditionalDataWindowEnum.AllowNavigation) != 0;
      bool skipAvailable = (enabledActions & EnabledActions4AdditionalDataWindowEnum.AllowSkipping) != 0;

      //Apply To all
      bool applyToAllAvailable = (enabledActions & EnabledActions4AdditionalDataWindowEnum.AllowApplyToAll) == EnabledActions4AdditionalDataWindowEnum.AllowApplyToAll;
      this.checkBoxApplyToAll.Visible = applyToAllAvailable;
      this.checkBoxApplyToAll.Enabled = !((enabledActions & EnabledActions4AdditionalDataWindowEnum.EnabledApplyToAll) == EnabledActions4AdditionalDataWindowEnum.EnabledApplyToAll);
      // This programmatic assignment does not raise Click, so it does not write back to the
      // manager.
      this.checkBoxApplyToAll.Checked = this.Manager.ApplyToAll;

      //Back
      bool backAvailable = goToNextAvailable;
      this.buttonBack.Visible = backAvailable;
      this.buttonBack.Enabled = (enabledActions & EnabledActions4AdditionalDataWindowEnum.GoToBack) == EnabledActions4AdditionalDataWindowEnum.GoToBack;

      //Next
      this.buttonNext.Visible = goToNextAvailable && (enabledActions & EnabledActions4AdditionalDataWindowEnum.GoToNext) == EnabledActions4AdditionalDataWindowEnum.GoToNext;
      // Next and Finish share one enable flag, EnabledNextFinish.
      this.buttonNext.Enabled = (enabledActions & EnabledActions4AdditionalDataWindowEnum.EnabledNextFinish) == EnabledActions4AdditionalDataWindowEnum.EnabledNextFinish;
      //Finish
      if ((enabledActions & EnabledActions4AdditionalDataWindowEnum.FinishProcess) == EnabledActions4AdditionalDataWindowEnum.FinishProcess) {
        // With Finish as AcceptButton, Enter also triggers it through the form's default-button
        // handling.
        this.AcceptButton = this.buttonFinish;
        this.buttonFinish.Visible = true;
      }
      else {
        this.AcceptButton = null;
        this.buttonFinish.Visible = false;
      }
      this.buttonFinish.Enabled = (enabledActions & EnabledActions4AdditionalDataWindowEnum.EnabledNextFinish) == EnabledActions4AdditionalDataWindowEnum.EnabledNextFinish;
      
      // True when the Next/Finish slot holds a visible button.
      bool goToNextOrFinishAvailable = (
        (goToNextAvailable && (enabledActions & EnabledActions4AdditionalDataWindowEnum.GoToNext) == EnabledActions4AdditionalDataWindowEnum.GoToNext) ||
        (enabledActions & EnabledActions4AdditionalDataWindowEnum.FinishProcess) == EnabledActions4AdditionalDataWindowEnum.FinishProcess);
      //Skip
      this.buttonSkip.Visible = goToNextAvailable && skipAvailable && (enabledActions & EnabledActions4AdditionalDataWindowEnum.GoToNext) == EnabledActions4AdditionalDataWindowEnum.GoToNext;
      this.buttonSkip.Enabled = (enabledActions & EnabledActions4AdditionalDataWindowEnum.EnabledNextFinishWithSkip) == EnabledActions4AdditionalDataWindowEnum.EnabledNextFinishWithSkip;
      //Skip + Finish
      this.buttonFinishSkip.Visible = skipAvailable && (enabledActions & EnabledActions4AdditionalDataWindowEnum.FinishProcess) == EnabledActions4AdditionalDataWindowEnum.FinishProcess;
      this.buttonFinishSkip.Enabled = (enabledActions & EnabledActions4AdditionalDataWindowEnum.EnabledNextFinishWithSkip) == EnabledActions4AdditionalDataWindowEnum.EnabledNextFinishWithSkip;

      // && binds tighter than ||, so this reads skipAvailable && ((navigation && GoToNext) ||
      // FinishProcess), matching the visibility of Skip or Skip & Finish.
      bool oneOfSkipFinishButtonsAvailable =
        skipAvailable && (goToNextAvailable && (enabledActions & EnabledActions4AdditionalDataWindowEnum.GoToNext) == EnabledActions4AdditionalDataWindowEnum.GoToNext ||
        (enabledActions & EnabledActions4AdditionalDataWindowEnum.FinishProcess) == EnabledActions4AdditionalDataWindowEnum.FinishProcess);
        
      //Cancel
      bool cancelProcessAvailable = true;
      this.CancelButton = this.buttonCancelProcess;
      this.buttonCancelProcess.Enabled = (enabledActions & EnabledActions4AdditionalDataWindowEnum.EnabledCancelProcess) == EnabledActions4AdditionalDataWindowEnum.EnabledCancelProcess;

      //Locations
      this._lastUsedLocation = 0;
      int w = 0;
      int counter = 0;
      //Cancel
      if (cancelProcessAvailable) {
        // Left = Width - offset keeps the gap to the right edge from the first capture.
        this.buttonCancelProcess.Left = this.Width - this._initialLocations[counter];
        w = this.Width - this.buttonCancelProcess.Left;
        counter++;
      }
      //Skip
      if (oneOfSkipFinishButtonsAvailable) {
        this.buttonSkip.Left = this.Width - this._initialLocations[counter];
        this.buttonFinishSkip.Left = this.Width - this._initialLocations[counter];
        w = this.Width - this.buttonSkip.Left;
        counter++;
      }
      //Finish
      if (goToNextOrFinishAvailable) {
        this.buttonNext.Left = this.Width - this._initialLocations[counter];
        this.buttonFinish.Left = this.Width - this._initialLocations[counter];
        w = this.Width - this.buttonNext.Left;
        counter++;
      }
      //Back
      if (backAvailable) {
        this.buttonBack.Left = this.Width - this._initialLocations[counter];
        w = this.Width - this.buttonBack.Left;
        counter++;
      }
      //Apply to all
      if (applyToAllAvailable) {
        // The AutoSize checkbox grows with its text; subtracting the growth keeps its right edge
        // fixed, e.g. growing from 79 to 100 pixels moves it 21 pixels further left.
        this.checkBoxApplyToAll.Left = this.Width - this._initialLocations[counter] - (this.checkBoxApplyToAll.Width - this._initialApplyToAllWidth);
        w = this.Width - this.checkBoxApplyToAll.Left;
        counter++;
      }

      // A form with Back is a multi-step flow and keeps Finish; a single step shows Ok. The text
      // is only assigned when it differs.
      if (backAvailable && this.buttonFinish.Text != this._labelFinish) {
        this.buttonFinish.Text = this._labelFinish;
      }
      else if (!backAvailable && this.buttonFinish.Text != this._labelOk) {
        this.buttonFinish.Text = this._labelOk;
      }

      // Since Cancel is always placed, w ends as the offset of the leftmost visible control.
      this._lastUsedLocation = w;
      this.UpdateGlossaryDefinitionWidth();
    }
    
    protected override void OnLayout(LayoutEventArgs levent) {
      base.OnLayout(levent);
      // Recomputed on every layout so the label follows form resizes.
      this.UpdateGlossaryDefinitionWidth();
    }

    /// <summary>
    /// Label width = Width - _lastUsedLocation - 8 - label.Left. For example, Width 600, offset 422
    /// and Left 10 give 160, ending the label 8 pixels before the leftmost button. It is only
    /// assigned when different, and skipped until a layout pass has run.
    /// </summary>
    private void UpdateGlossaryDefinitionWidth() {
      if (this.Manager != null) {
        if (this._lastUsedLocation > 0 && this.labelGlossaryDefinition.Width != this.Width - this._lastUsedLocation - _cMargin - this.labelGlossaryDefinition.Left) {
          this.labelGlossaryDefinition.Width = this.Width - this._lastUsedLocation - _cMargin - this.labelGlossaryDefinition.Left;
        }
      }
    }

    protected override void Dispose(bool disposing) {
      if( disposing && (this.components != null)) {
        this.components.Dispose();
      }
      base.Dispose(disposing);
      // Clearing Manager after base disposal removes both event subscriptions from the manager.
      this.Manager = null;
    }

    /// <summary>
    /// Next and Finish share one designer location, as do Skip and Skip &amp; Finish, because each
    /// pair occupies the same slot. The checkbox handler is attached to Click rather than
    /// CheckedChanged.
    /// </summary>
    private void InitializeComponent() {
      this.buttonNext = new System.Windows.Forms.Button();
      this.buttonCancelProcess = new System.Windows.Forms.Button();
      this.checkBoxApplyToAll = new System.Windows.Forms.CheckBox();
      this.buttonBack = new System.Windows.Forms.Button();
      this.buttonFinish = new System.Windows.Forms.Button();
      this.buttonSkip = new System.Windows.Forms.Button();
      this.buttonFinishSkip = new System.Windows.Forms.Button();
      ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
      this.panelHeader.SuspendLayout();
      this.panelMain.SuspendLayout();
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
      // labelGlossaryDefinition
      //
      this.labelGlossaryDefinition.AutoEllipsis = true;
      // 
      // buttonNext
      // 
      this.buttonNext.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
      this.buttonNext.BackColor = System.Drawing.SystemColors.Control;
      this.buttonNext.Location = new System.Drawing.Point(344, 326);
      this.buttonNext.Name = "buttonNext";
      this.buttonNext.Size = new System.Drawing.Size(75, 23);
      this.buttonNext.TabIndex = 2;
      this.buttonNext.Text = "Next >";
      this.buttonNext.UseVisualStyleBackColor = false;
      this.buttonNext.Click += new System.EventHandler(this.buttonNext_Click);
      // 
      // buttonCancelProcess
      // 
      this.buttonCancelProcess.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
      this.buttonCancelProcess.BackColor = System.Drawing.SystemColors.Control;
      this.buttonCancelProcess.DialogResult = System.Windows.Forms.DialogResult.Ignore;
      this.buttonCancelProcess.Location = new System.Drawing.Point(506, 326);
      this.buttonCancelProcess.Name = "buttonCancelProcess";
      this.buttonCancelProcess.Size = new System.Drawing.Size(75, 23);
      this.buttonCancelProcess.TabIndex = 5;
      this.buttonCancelProcess.Text = "&Cancel";
      this.buttonCancelProcess.UseVisualStyleBackColor = false;
      this.buttonCancelProcess.Click += new System.EventHandler(buttonCancelProcess_Click);
      // 
      // checkBoxApplyToAll
      // 
      this.checkBoxApplyToAll.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
      this.checkBoxApplyToAll.AutoSize = true;
      this.checkBoxApplyToAll.Location = new System.Drawing.Point(178, 330);
      this.checkBoxApplyToAll.Name = "checkBoxApplyToAll";
      this.checkBoxApplyToAll.RightToLeft = System.Windows.Forms.RightToLeft.No;
      this.checkBoxApplyToAll.Size = new System.Drawing.Size(79, 17);
      this.checkBoxApplyToAll.TabIndex = 0;
      this.checkBoxApplyToAll.Text = "Apply to all";
      this.checkBoxApplyToAll.Click += new System.EventHandler(this.checkBoxApplyToAll_CheckedChanged);
      // 
      // buttonBack
      // 
      this.buttonBack.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
      this.buttonBack.BackColor = System.Drawing.SystemColors.Control;
      this.buttonBack.Location = new System.Drawing.Point(263, 326);
      this.buttonBack.Name = "buttonBack";
      this.buttonBack.Size = new System.Drawing.Size(75, 23);
      this.buttonBack.TabIndex = 1;
      this.buttonBack.Text = "< Back";
      this.buttonBack.UseVisualStyleBackColor = false;
      this.buttonBack.Click += new System.EventHandler(this.buttonBack_Click);
      // 
      // buttonFinish
      // 
      this.buttonFinish.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
      this.buttonFinish.BackColor = System.Drawing.SystemColors.Control;
      this.buttonFinish.Location = new System.Drawing.Point(344, 326);
      this.buttonFinish.Name = "buttonFinish";
      this.buttonFinish.Size = new System.Drawing.Size(75, 23);
      this.buttonFinish.TabIndex = 3;
      this.buttonFinish.Text = "Finish";
      this.buttonFinish.UseVisualStyleBackColor = false;
      this.buttonFinish.Click += new System.EventHandler(this.buttonFinish_Click);
      // 
      // buttonSkip
      // 
      this.buttonSkip.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
      this.buttonSkip.BackColor = System.Drawing.SystemColors.Control;
      this.buttonSkip.Location = new System.Drawing.Point(425, 326);
      this.buttonSkip.Name = "buttonSkip";
      this.buttonSkip.Size = new System.Drawing.Size(75, 23);
      this.buttonSkip.TabIndex = 3;
      this.buttonSkip.Text = "Skip";
      this.buttonSkip.UseVisualStyleBackColor = false;
      this.buttonSkip.Click += new System.EventHandler(this.buttonSkip_Click);
      // 
      // buttonFinishSkip
      // 
      this.buttonFinishSkip.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
      this.buttonFinishSkip.BackColor = System.Drawing.SystemColors.Control;
      this.buttonFinishSkip.Location = new System.Drawing.Point(425, 326);
      this.buttonFinishSkip.Name = "buttonFinishSkip";
      this.buttonFinishSkip.Size = new System.Drawing.Size(75, 23);
      this.buttonFinishSkip.TabIndex = 4;
      this.buttonFinishSkip.Text = "Skip && Finish";
      this.buttonFinishSkip.UseVisualStyleBackColor = false;
      this.buttonFinishSkip.Click += new System.EventHandler(this.buttonFinishSkip_Click);
      // 
      // FormAdditionalData
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
      this.ClientSize = new System.Drawing.Size(592, 366);
      this.Controls.Add(this.buttonSkip);
      this.Controls.Add(this.buttonCancelProcess);
      this.Controls.Add(this.buttonFinishSkip);
      this.Controls.Add(this.buttonNext);
      this.Controls.Add(this.buttonFinish);
      this.Controls.Add(this.buttonBack);
      this.Controls.Add(this.checkBoxApplyToAll);
      this.Name = "FormAdditionalData";
      this.Controls.SetChildIndex(this.labelGlossaryDefinition, 0);
      this.Controls.SetChildIndex(this.checkBoxApplyToAll, 0);
      this.Controls.SetChildIndex(this.pictureBoxObjectImage, 0);
      this.Controls.SetChildIndex(this.panelMain, 0);
      this.Controls.SetChildIndex(this.buttonBack, 0);
      this.Controls.SetChildIndex(this.buttonFinish, 0);
      this.Controls.SetChildIndex(this.buttonNext, 0);
      this.Controls.SetChildIndex(this.buttonFinishSkip, 0);
      this.Controls.SetChildIndex(this.buttonCancelProcess, 0);
      this.Controls.SetChildIndex(this.buttonSkip, 0);
      ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
      this.panelHeader.ResumeLayout(false);
      this.panelHeader.PerformLayout();
      this.panelMain.ResumeLayout(false);
      this.ResumeLayout(false);
      this.PerformLayout();
    }

  }

}

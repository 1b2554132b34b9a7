/*
 * Binds a preferences dialog to an IPreferencesWindowManager in both directions. Control events
 * write the entered minutes and the dynamic-pricing flag into the manager, and the manager's
 * PropertyChanged events push values, touch-screen keypads and focus back into the controls.
 * Assigning Manager unhooks the old manager, hooks the new one and replays every property under
 * the name "AllProperties", so the controls start in step with it. When the dialog closes with OK,
 * the manager validates the preferences; any result other than AllIsOK cancels the close and may
 * move focus to the offending box through FocusedControl.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
  /// <summary>
  /// Notes: Locale: Used Resource Files: CashDeskPresentationLayer
  /// </summary>
  public partial class FormPreferences : SecondaryWindowForm
  {

    #region private constants

    /// <summary>
    /// Localization domain passed with each LocalizationEnum value to look up this form's texts.
    /// </summary>
    private const int _cLocalizationDomain = 41;

    #endregion

    #region private variables

    private IPreferencesWindowManager _manager;

    #endregion

    #region private constructors

    #endregion

    #region private Localization

    /// <summary>
    /// The numeric values of these members (0 to 4) are the message numbers inside the domain, so
    /// reordering or inserting members changes which text is shown.
    /// </summary>
    private enum LocalizationEnum
    {
      OnLineServices,
      CheckStatusEveryXMinutes,
      DeadlineBeforeProduction,
      DeadlineBeforeProductionXMinutes,
      DynamicPricing
    }

    /// <summary>
    /// Reads the text from the shared message file, keyed by this form's domain and the member's
    /// numeric value.
    /// </summary>
    private static string FindMessage(LocalizationEnum localizationNumber)
    {
      return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
    }

    #endregion

    #region constructors / destructor

    /// <summary>
    /// Wires the form to a new PreferencesWindowManager when no manager is supplied.
    /// </summary>
    public FormPreferences() : this(new PreferencesWindowManager()) { }

    public FormPreferences(IPreferencesWindowManager manager)
    {
      InitializeComponent();

      // Localized texts are only loaded when DesignMode is false.
      if (!DesignMode)
      {
        string colon = LocalizedText.Colon;

        labelCheckStatus.Text = FindMessage(LocalizationEnum.OnLineServices) + LocalizedText.Colon;
        labelDeadline.Text = FindMessage(LocalizationEnum.DeadlineBeforeProduction) + LocalizedText.Colon;
        checkBoxDynamic.Text = FindMessage(LocalizationEnum.DynamicPricing);

        // With a deadline of 0, assigning Manager leaves the box at its designer value of 0, so
        // its ValueChanged handler may not fill the label; the text is formatted here instead.
        if (manager != null && manager.DeadlineBeforeProductionInMinutes == 0)
        {
          labelDeadlineXMinutes.Text = String.Format(FindMessage(LocalizationEnum.DeadlineBeforeProductionXMinutes), (int)numericBoxDeadline.Value);
        }
      }

      // Assigned last, so the replay of all properties runs after the labels are localized.
      Manager = manager;
    }

    #endregion

    #region public properties

    public IPreferencesWindowManager Manager
    {
      get
      {
        return _manager;
      }
      set
      {
        // Unsubscribing keeps the previous manager from driving this form; Dispose sets null to
        // run this step.
        if (Manager != null)
        {
          Manager.CloseWindowRequired -= Manager_CloseWindowRequired;
          Manager.PropertyChanged -= Manager_PropertyChanged;
        }

        _manager = value;
        // The base SecondaryWindowForm receives the same manager.
        base.Manager = _manager;

        if (Manager != null)
        {
          Manager.CloseWindowRequired += Manager_CloseWindowRequired;
          Manager.PropertyChanged += Manager_PropertyChanged;
          // Replays every property so values, keypads and focus match the new manager at once.
          Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
        }
      }
    }

    #endregion

    #region protected methods

    /// <summary>
    /// The manager's requested control wins; otherwise focus goes to the check-status box, or to
    /// the next tab stop after it.
    /// </summary>
    protected override void OnShown(EventArgs e)
    {
      base.OnShown(e);

      // set focus
      if (Manager != null && Manager.FocusedControl != Controls4PreferencesWindowEnum.None)
      {
        Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("FocusedControl"));
      }
      else if (numericBoxCheckStatus.CanSelect && numericBoxCheckStatus.CanFocus)
      {
        numericBoxCheckStatus.Select(); 
        numericBoxCheckStatus.Focus();
      }
      else
      {
        SelectNextControl(numericBoxCheckStatus, true, true, true, true);
      }
    }

    protected override void OnClosing(CancelEventArgs e)
    {
      base.OnClosing(e);

      if (Manager != null)
      {
        // Copied before validation, so the manager sees how the dialog was closed even if the
        // close is then cancelled.
        Manager.DialogResult = DialogResult;
      }

      // Validation runs only when nothing has cancelled closing and the result is OK.
      if (!e.Cancel)
      {
        if (Manager != null && Manager.DialogResult == DialogResult.OK)
        {
          Cursor cursor = Cursor;
          Cursor = Cursors.WaitCursor;

          PreferencesValidityEnum ret = Manager.IsPreferencesValid();
          Controls4PreferencesWindowEnum controlToFocus = Controls4PreferencesWindowEnum.None;

          // Only this result maps to a control; other invalid results cancel the close without
          // moving focus.
          if (ret == PreferencesValidityEnum.CheckOnLineStatusInMinutesIsNotValid)
          {
            controlToFocus = Controls4PreferencesWindowEnum.CheckOnLineStatusInMinutes;
          }
          
          if (ret != PreferencesValidityEnum.AllIsOK)
          {
            e.Cancel = true;
            // FocusedControl raises PropertyChanged only on a change, so clearing it first makes
            // the next assignment fire and refocus the box even if it was requested before.
            Manager.FocusedControl = Controls4PreferencesWindowEnum.None;

            if (controlToFocus != Controls4PreferencesWindowEnum.None)
            {
              Manager.FocusedControl = controlToFocus;
            }
          }

          Cursor = cursor;
        }
      }
    }

    #endregion

    #region pripvate methods

    /// <summary>
    /// Routes each manager change to its control; "AllProperties" matches every branch. Setting a
    /// control here can raise its ValueChanged or CheckedChanged handler, which writes the same
    /// value back; the manager ignores equal values, so the round trip ends.
    /// </summary>
    private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
    {
      if (e.PropertyName == "CheckOnLineStatusInMinutes" || e.PropertyName == "AllProperties")
      {
        numericBoxCheckStatus.Value = Manager.CheckOnLineStatusInMinutes;
      }

      if (e.PropertyName == "DeadlineBeforeProductionInMinutes" || e.PropertyName == "AllProperties")
      {
        numericBoxDeadline.Value = Manager.DeadlineBeforeProductionInMinutes;
      }

      if (e.PropertyName == "IsDynamicPricing" || e.PropertyName == "AllProperties")
      {
        checkBoxDynamic.Checked = Manager.IsDynamicPricing;
      }

      if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
      {
        if (Manager.UseTouchScreenExtension)
        {
          TouchScreenExtension.Add(numericBoxCheckStatus, PresentationLayerHelper.NumericPadKeyboard);
          TouchScreenExtension.Add(numericBoxDeadline, PresentationLayerHelper.NumericPadKeyboard);
        }
        else
        {
          TouchScreenExtension.Remove(numericBoxCheckStatus);
          TouchScreenExtension.Remove(numericBoxDeadline);
        }
      }

      if (e.PropertyName == "FocusedControl" || e.PropertyName == "AllProperties")
      {
        Control control = null;

        // None or any unlisted value leaves control null, so focus stays where it is.
        switch (Manager.FocusedControl)
        {
          case Controls4PreferencesWindowEnum.CheckOnLineStatusInMinutes:
            control = numericBoxCheckStatus;
            break;
          case Controls4PreferencesWindowEnum.DeadlineBeforeProductionInMinutes:
            control = numericBoxDeadline;
            break;
          case Controls4PreferencesWindowEnum.IsDynamicPricing:
            control = checkBoxDynamic;
            break;
        }

        if (control != null)
        {
          if (control.CanSelect && control.CanFocus)
          {
            control.Select();
            control.Focus();
          }
          else
          {
            // Moves forward through tab stops, including nested controls and wrapping around.
            SelectNextControl(control, true, true, true, true);
          }
        }
      }
    }

    /// <summary>
    /// Lets the manager close the window.
    /// </summary>
    private void Manager_CloseWindowRequired(object sender, EventArgs e)
    {
      Close();
    }

    private void checkBoxDynamic_CheckedChanged(object sender, EventArgs e)
    {
      Manager.IsDynamicPricing = checkBoxDynamic.Checked;
    }

    private void numericBoxCheckStatus_ValueChanged(object sender, EventArgs e)
    {
      Manager.CheckOnLineStatusInMinutes = (int)numericBoxCheckStatus.Value;
      // The cast drops any fraction, e.g. 10.7 becomes 10, and 10 fills the message's placeholder.
      labelCheckStatusEveryXMinutes.Text = String.Format(FindMessage(LocalizationEnum.CheckStatusEveryXMinutes), (int)numericBoxCheckStatus.Value);
    }

    private void numericBoxDeadline_ValueChanged(object sender, EventArgs e)
    {
      Manager.DeadlineBeforeProductionInMinutes = (int)numericBoxDeadline.Value;
      labelDeadlineXMinutes.Text = String.Format(FindMessage(LocalizationEnum.DeadlineBeforeProductionXMinutes), (int)numericBoxDeadline.Value);
    }

    #endregion

    /// <summary>
    /// Keypads are detached before the components are disposed; setting Manager to null afterwards
    /// unsubscribes from the manager's events.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        TouchScreenExtension.Remove(numericBoxCheckStatus);
        TouchScreenExtension.Remove(numericBoxDeadline);

        if (components != null)
        {
          components.Dispose();
        }
      }

      base.Dispose(disposing);

      Manager = null;
    }
  }
}

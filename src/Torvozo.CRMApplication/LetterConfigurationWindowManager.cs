/*
 * Loads a stored LetterConfigurationView into the base window's properties, mapping each stored
 * production-mode enum onto the window's own enum, and keeps the view for later validation.
 * Whenever ProduceDataExport changes, the OnPropertyChanged override mirrors it into the
 * AutomaticDataExportProduction bit of EnabledControls. IsLetterConfigurationValid copies the
 * window's printer, flag, template, subject and path values into the stored view, asks
 * LetterServiceManager to validate it, and on failure puts every writable property back from a
 * reflection snapshot, shows the service's message and maps the failure code. Default template
 * names come from an attribute list fetched in the constructor and are found by fixed ids.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Reflection;
using TorvoZo.Resources;
using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;
using MyResources = TorvoZo.Resources.CashDeskServices;
using Torvozo.CRMServices;
using Torvozo.PresentationLayer;
using Torvozo.Internationalization;
using Torvozo.Helpers;
using Torvozo.Application;
using Torvozo.Services;
using System.ComponentModel;

namespace Torvozo.CRMApplication
{
  internal class LetterConfigurationWindowManager : LetterConfigWindowManager
  {
    /// <summary>
    /// Domain number passed together with each LocalizationEnum value to LocalizedText, so the enum
    /// values act as message numbers inside this domain.
    /// </summary>
    private const Int32 _cLocalizationDomain = 26;

    /// <summary>
    /// Ids compared with AttributeTypeView.Id in GetDefaultTemplate, one for each overridden
    /// default-template getter.
    /// </summary>
    private const string _cRLetterId = "RLetter";
    private const string _cLabelId = "Label";
    private const string _cRMailId = "RMail";
    private const string _cNCLetterId = "NCLetter";
    private const string _cNCMailId = "NCMail";

    /// <summary>
    /// Numbering starts at 0 and is implicit, so inserting a member shifts the message number of
    /// every later member.
    /// </summary>
    enum LocalizationEnum : int
    {
      TitleText = 0,
      DefinitionText,
      ProfileLocal,
    }

    private LetterConfigurationView _letterConfiguration;
    /// <summary>
    /// Icon and bitmap are loaded for each instance and released in Dispose.
    /// </summary>
    private Icon _defaultIcon = ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Actions.LetterLabel-Configuration");
    private Image _defaultImage = ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.LetterLabel-Configuration", 32, 32);
    /// <summary>
    /// Stays null when no configuration is passed, which makes every default-template lookup return
    /// an empty string.
    /// </summary>
    private AttributeTypeView[] _templates;

    public LetterConfigurationWindowManager(LetterConfigurationView letterConfiguration)
    {
      // The touch-screen extension is on unless the service returns a right whose Value is false;
      // a null right also turns it on.
      ValidationView tsRight = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
      this.UseTouchScreenExtension = tsRight != null ? tsRight.Value : true;
			this.TitleIcon = _defaultIcon;
			this.TitleText = FindMessage(LocalizationEnum.TitleText);

      // The header stays empty when there is no configuration and is replaced by the localized
      // profile text only when one is given.
      this.ControlHeader = string.Empty;
			this.DefinitionText = FindMessage(LocalizationEnum.DefinitionText);
      DefinitionImage = _defaultImage;

      _letterConfiguration = letterConfiguration;
      // With a null configuration every property keeps the base defaults and _templates stays
      // null.
      if (_letterConfiguration != null)
      {
        this.ControlHeader = FindMessage(LocalizationEnum.ProfileLocal);
        this.LetterPrinter = _letterConfiguration.LetterPrinter;
        this.ProduceReservationLetter = _letterConfiguration.ProduceReservationLetter;
        // Only AfterEachReservation and AtTheEndOfTheBatch are mapped; any other stored mode
        // leaves the base default AfterEachReservation.
        switch (_letterConfiguration.ReservationLetterProductionMode)
        {
          case AutomaticLetterLabelProductionModeEnum.AfterEachReservation:
            this.ReservationLetterProductionMode = AutomaticLetterLabelProductionMode.AfterEachReservation;
            break;
          case AutomaticLetterLabelProductionModeEnum.AtTheEndOfTheBatch:
            this.ReservationLetterProductionMode = AutomaticLetterLabelProductionMode.AtTheEndOfTheBatch;
            break;
        }
        this.ReservationLetterTemplate = _letterConfiguration.ReservationLetterTemplate;

        this.ProduceNonconformityLetter = _letterConfiguration.ProduceNonconformityLetter;
        switch (_letterConfiguration.NonConformityLetterProductionMode)
        {
          case AutomaticLetterLabelProductionModeEnum.AfterEachReservation:
            this.NonConformityLetterProductionMode = AutomaticLetterLabelProductionMode.AfterEachReservation;
            break;
          case AutomaticLetterLabelProductionModeEnum.AtTheEndOfTheBatch:
            this.NonConformityLetterProductionMode = AutomaticLetterLabelProductionMode.AtTheEndOfTheBatch;
            break;
          case AutomaticLetterLabelProductionModeEnum.AtConformityChecking:
            this.NonConformityLetterProductionMode = AutomaticLetterLabelProductionMode.AtConformityChecking;
            break;
        }
        this.ProduceNonconformityLabel = _letterConfiguration.ProduceNonconformityLabel;
        // The only mapped value, AtConformityChecking, equals the base default, so the label mode
        // ends up AtConformityChecking whatever is stored.
        switch (_letterConfiguration.NonConformityLabelProductionMode)
        {
          case AutomaticLetterLabelProductionModeEnum.AtConformityChecking:
            this.NonConformityLabelProductionMode = AutomaticLetterLabelProductionMode.AtConformityChecking;
            break;
        }
        this.NonconformityLetterTemplate = _letterConfiguration.NonconformityLetterTemplate;
        this.LabelPrinter = _letterConfiguration.LabelPrinter;
        this.ProduceLabel = _letterConfiguration.ProduceLabel;
        switch (_letterConfiguration.LabelProductionMode)
        {
          case AutomaticLetterLabelProductionModeEnum.AfterEachReservation:
            this.LabelProductionMode = AutomaticLetterLabelProductionMode.AfterEachReservation;
            break;
          case AutomaticLetterLabelProductionModeEnum.AtTheEndOfTheBatch:
            this.LabelProductionMode = AutomaticLetterLabelProductionMode.AtTheEndOfTheBatch;
            break;
        }
        this.LabelTemplate = _letterConfiguration.LabelTemplate;
        this.ProduceReservationMail = _letterConfiguration.ProduceReservationMail;
        // The only mapped value equals the base default, so the reservation mail mode ends up
        // AfterEachReservation whatever is stored.
        switch (_letterConfiguration.ReservationMailProductionMode)
        {
          case AutomaticLetterLabelProductionModeEnum.AfterEachReservation:
            this.ReservationMailProductionMode = AutomaticLetterLabelProductionMode.AfterEachReservation;
            break;
        }
        this.ReservationMailTemplate = _letterConfiguration.ReservationMailTemplate;
        this.ReservationMailSubject = _letterConfiguration.ReservationMailSubject;
        this.ProduceNonconformityMail = _letterConfiguration.ProduceNonConformityMail;
        // A stored AtTheEndOfTheBatch has no case here, so it leaves the base default
        // AfterEachReservation.
        switch (_letterConfiguration.NonConformityMailProductionMode)
        {
          case AutomaticLetterLabelProductionModeEnum.AfterEachReservation:
            this.NonconformityMailProductionMode = AutomaticLetterLabelProductionMode.AfterEachReservation;
            break;
          case AutomaticLetterLabelProductionModeEnum.AtConformityChecking:
            this.NonconformityMailProductionMode = AutomaticLetterLabelProductionMode.AtConformityChecking;
            break;
        }
        this.NonconformityMailTemplate = _letterConfiguration.NonConformityMailTemplate;
        this.NonconformityMailSubject = _letterConfiguration.NonConformityMailSubject;
        // The bit is set before the flag is assigned. When the flag is true, its setter also
        // raises a change that sets the same bit in OnPropertyChanged, and ORing twice gives the
        // same result; when it is false nothing is raised and the bit stays clear.
        if (_letterConfiguration.ProduceDataExport == true)
        {
          this.EnabledControls |= Controls4LetterConfigurationWindowEnum.AutomaticDataExportProduction;
        }
        this.ProduceDataExport = _letterConfiguration.ProduceDataExport;
        switch (_letterConfiguration.DataExportProductionMode)
        {
          case AutomaticDataExportProductionModeEnum.OneFilePerDay:
            this.DataExportProductionMode = AutomaticDataExportProductionMode.OneFilePerDay;
            break;
          case AutomaticDataExportProductionModeEnum.OneFilePerDayAndBatch:
            this.DataExportProductionMode = AutomaticDataExportProductionMode.OneFilePerDayAndBatch;
            break;
        }
        this.FilePathDataExport = _letterConfiguration.FilePathDataExport;
        this.ProduceIssuingReport = _letterConfiguration.ProduceIssuingReport;
        // Fetched once per window; GetDefaultTemplate only searches this array and never calls the
        // service again.
        _templates = LetterServiceManager.MyInstance.GetLetterConfigurationDefaultTemplates();
      }
      // DialogResult starts as Cancel; a caller that closes the window without setting another
      // result sees Cancel.
      this.DialogResult = DialogResult.Cancel;
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        if (_defaultIcon != null)
        {
          _defaultIcon.Dispose();
        }
        if (_defaultImage != null)
        {
          _defaultImage.Dispose();
        }
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// Runs after each real change raised by a base setter, including those made while the
    /// constructor loads values.
    /// </summary>
    protected override void OnPropertyChanged(PropertyChangedEventArgs e)
    {
      base.OnPropertyChanged(e);
      switch (e.PropertyName)
      {
        case "ProduceDataExport":
          // With current flags A and data-export bit F, true gives A | F and false gives A & ~F,
          // so other bits are kept. Assigning EnabledControls raises a second call with a name
          // that matches no case, so the handler does not recurse.
          EnabledControls = (Controls4LetterConfigurationWindowEnum)(ProduceDataExport == true ? (Int32)EnabledControls | (Int32)Controls4LetterConfigurationWindowEnum.AutomaticDataExportProduction : (Int32)EnabledControls & ~(Int32)Controls4LetterConfigurationWindowEnum.AutomaticDataExportProduction);
          break;
      }
    }

    private static string FindMessage(LocalizationEnum localizationNumber)
    {
      // Looks the text up in MyLocalization.MdbFileName under this class's domain, using the enum
      // member's number.
      return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (Int32)localizationNumber);
    }

    public override LetterConfigurationValidityEnum IsLetterConfigurationValid()
    {
      // Without a stored configuration there is nothing to validate, so the window is accepted.
      if (_letterConfiguration == null)
      {
        return LetterConfigurationValidityEnum.LetterConfigurationIsValid;
      }
      Cursor oldCursor = this.Cursor;
      this.Cursor = Cursors.WaitCursor;
      // Snapshot of every public instance property, read-only ones included, taken before any
      // write so a failed validation can roll the view back.
      Dictionary<PropertyInfo, object> propertyValues = new Dictionary<PropertyInfo,object>();
      PropertyInfo[] propertyInfos = _letterConfiguration.GetType().GetProperties(BindingFlags.Instance | BindingFlags.Public);
      if (propertyInfos != null && propertyInfos.Length > 0)
      {
        foreach (PropertyInfo propertyInfo in propertyInfos)
        {
          propertyValues[propertyInfo] = propertyInfo.GetValue(_letterConfiguration, null);
        }
      }

      _letterConfiguration.LetterPrinter = this.LetterPrinter;
      _letterConfiguration.ProduceReservationLetter = this.ProduceReservationLetter;
      _letterConfiguration.ReservationLetterTemplate = this.ReservationLetterTemplate;
      _letterConfiguration.ProduceReservationMail = this.ProduceReservationMail;
      _letterConfiguration.ReservationMailTemplate = this.ReservationMailTemplate;
      _letterConfiguration.ReservationMailSubject = this.ReservationMailSubject;
      _letterConfiguration.ProduceNonconformityLetter = this.ProduceNonconformityLetter;
      _letterConfiguration.NonconformityLetterTemplate = this.NonconformityLetterTemplate;
      _letterConfiguration.ProduceNonconformityLabel = this.ProduceNonconformityLabel;
      _letterConfiguration.NonConformityMailTemplate = this.NonconformityMailTemplate;
      _letterConfiguration.NonConformityMailSubject = this.NonconformityMailSubject;
      _letterConfiguration.LabelPrinter = this.LabelPrinter;
      _letterConfiguration.ProduceLabel = this.ProduceLabel;
      _letterConfiguration.LabelTemplate = this.LabelTemplate;
      _letterConfiguration.ProduceDataExport = this.ProduceDataExport;
      _letterConfiguration.FilePathDataExport = this.FilePathDataExport;

      // Values are written before the call because the service validates the view object itself.
      LetterConfigurationValidationView letterValidationResult = LetterServiceManager.MyInstance.ValidateLetterConfiguration(_letterConfiguration);
      // A null result is treated like Valid, and the view then keeps the newly copied values.
      if (letterValidationResult != null && letterValidationResult.Value != LetterConfigurationValidationValueEnum.Valid)
      {
        if (propertyInfos != null && propertyInfos.Length > 0)
        {
          foreach (PropertyInfo propertyInfo in propertyInfos)
          {
            // Read-only properties were captured but are skipped here, since they cannot be
            // assigned.
            if (propertyInfo.CanWrite == true)
            {
              propertyInfo.SetValue(_letterConfiguration, propertyValues[propertyInfo], null);
            }
          }
        }

        // A failed check forces Cancel even if a caller set another result earlier.
        this.DialogResult = DialogResult.Cancel;
        if (!string.IsNullOrEmpty(letterValidationResult.Message))
        {
          StandardMessageBoxEventArgs ea = Torvozo.Application.HelperClass.GetStandardMessageBoxEventArgs(letterValidationResult.Message, string.Empty);
          ea.Parameters.StandardMessageBoxIcon = StandardMessageBoxIcon.Information;
          ea.Parameters.StandardMessageBoxButtons = StandardMessageBoxButtons.OK;
          // The wait cursor is swapped for the default one while the message box is open, then
          // restored afterwards.
          this.Cursor = Cursors.Default;
          PresentationLayerHelper.ShowStandardMessageBox(this, ea);
          this.Cursor = oldCursor;
        }
        this.Cursor = oldCursor;
        switch (letterValidationResult.Value)
        {
          case LetterConfigurationValidationValueEnum.LetterPrinterIsNotValid:
            return LetterConfigurationValidityEnum.LetterPrinterIsNotValid;
          case LetterConfigurationValidationValueEnum.ReservationLetterTemplateIsNotValid:
            return LetterConfigurationValidityEnum.ReservationLetterTemplateIsNotValid;
          case LetterConfigurationValidationValueEnum.NonconformityLetterTemplateIsNotValid:
            return LetterConfigurationValidityEnum.NonconformityLetterTemplateIsNotValid;
          case LetterConfigurationValidationValueEnum.LabelPrinterIsNotValid:
            return LetterConfigurationValidityEnum.LabelPrinterIsNotValid;
          case LetterConfigurationValidationValueEnum.LabelTemplateIsNotValid:
            return LetterConfigurationValidityEnum.LabelTemplateIsNotValid;
          case LetterConfigurationValidationValueEnum.ReservationMailTemplateIsNotValid:
            return LetterConfigurationValidityEnum.ReservationMailTemplateIsNotValid;
          case LetterConfigurationValidationValueEnum.NonconformityMailTemplateIsNotValid:
            return LetterConfigurationValidityEnum.NonconformityMailTemplateIsNotValid;
          case LetterConfigurationValidationValueEnum.FilePathDataExportIsNotValid:
            return LetterConfigurationValidityEnum.FilePathDataExportIsNotValid;
          // A failure code with no case here reports valid, even though the view has already been
          // rolled back and DialogResult set to Cancel.
          default:
            return LetterConfigurationValidityEnum.LetterConfigurationIsValid;
        }
      }
      else
      {
        this.Cursor = oldCursor;
        return LetterConfigurationValidityEnum.LetterConfigurationIsValid;
      }
    }

    public override string GetReservationLetterDefaultTemplate()
    {
      return GetDefaultTemplate(_cRLetterId);
    }

    public override string GetLabelDefaultTemplate()
    {
      return GetDefaultTemplate(_cLabelId);
    }

    public override string GetReservationMailDefaultTemplate()
    {
      return GetDefaultTemplate(_cRMailId);
    }

    public override string GetNonConformityLetterDefaultTemplate()
    {
      return GetDefaultTemplate(_cNCLetterId);
    }

    public override string GetNonconformityMailDefaultTemplate()
    {
      return GetDefaultTemplate(_cNCMailId);
    }

    /// <summary>
    /// Returns the DefaultValue text of the first string attribute whose Id equals templateId, an
    /// empty string when DefaultValue is null, and an empty string when there is no list or no
    /// match.
    /// </summary>
    private string GetDefaultTemplate(string templateId)
    {
      if (_templates != null && _templates.Length > 0)
      {
        foreach (AttributeTypeView view in _templates)
        {
          // Entries of other attribute types are skipped even when their Id matches.
          if (view is StringAttributeTypeView && view.Id == templateId)
          {
            StringAttributeTypeView stringView = (StringAttributeTypeView)view;
            return stringView.DefaultValue != null ? stringView.DefaultValue.ToString() : string.Empty;
          }
        }
      }
      return string.Empty;
    }
  }
}

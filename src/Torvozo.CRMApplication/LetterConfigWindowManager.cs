/*
 * Holds the editable settings of a letter, label, mail, data-export and issuing-report
 * configuration window as plain properties on top of SecondaryWindowManager. Every getter, setter
 * and method first checks Disposed and throws ObjectDisposedException once the manager is
 * disposed, so nothing may read or write these values after disposal. Each setter compares the new
 * value with the current one through the getter, and only when they differ stores it and calls
 * OnPropertyChanged with the property's name, so listeners and overriding handlers see one
 * notification per real change. The validation method and the five default-template getters return
 * neutral answers here (valid, empty string) and are virtual so a derived manager can give real
 * ones.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;

namespace Torvozo.CRMApplication
{
  /// <summary>
  /// Keeps no link to any stored configuration: values live only in the fields below until a caller
  /// reads them back through the ILetterConfigWindowManager members.
  /// </summary>
  internal class LetterConfigWindowManager : SecondaryWindowManager, ILetterConfigWindowManager
  {
    /// <summary>
    /// Initial field values apply whenever nothing else is assigned: every Produce flag is false
    /// and every printer, template, subject and path is an empty string.
    /// </summary>
    private string _letterPrinter = string.Empty;
    private bool _produceReservationLetter = false;
    private string _reservationLetterTemplate = string.Empty;
    /// <summary>
    /// The reservation letter defaults to AfterEachReservation, while the nonconformity letter and
    /// label below default to AtConformityChecking; a loader that never calls a mode setter leaves
    /// these values in place.
    /// </summary>
    private AutomaticLetterLabelProductionMode _reservationLetterProductionMode = AutomaticLetterLabelProductionMode.AfterEachReservation;
    private bool _produceNonconformityLetter = false;
    private AutomaticLetterLabelProductionMode _nonConformityLetterProductionMode = AutomaticLetterLabelProductionMode.AtConformityChecking;
    private bool _produceNonconformityLabel = false;
    private AutomaticLetterLabelProductionMode _nonConformityLabelProductionMode = AutomaticLetterLabelProductionMode.AtConformityChecking;
    private string _nonconformityLetterTemplate = string.Empty;
    private bool _produceNonconformityMail = false;
    /// <summary>
    /// Unlike the nonconformity letter and label, the nonconformity mail starts at
    /// AfterEachReservation.
    /// </summary>
    private AutomaticLetterLabelProductionMode _nonconformityMailProductionMode = AutomaticLetterLabelProductionMode.AfterEachReservation;
    private string _nonconformityMailTemplate = string.Empty;
    private string _nonconformityMailSubject = string.Empty;
    private string _labelPrinter = string.Empty;
    private bool _produceLabel = false;
    /// <summary>
    /// Reservation label and reservation mail also start at AfterEachReservation, so all
    /// reservation-side outputs share the same initial mode.
    /// </summary>
    private AutomaticLetterLabelProductionMode _labelProductionMode = AutomaticLetterLabelProductionMode.AfterEachReservation;
    private string _labelTemplate = string.Empty;
    private bool _produceReservationMail = false;
    private AutomaticLetterLabelProductionMode _reservationMailProductionMode = AutomaticLetterLabelProductionMode.AfterEachReservation;
    private string _reservationMailTemplate = string.Empty;
    private string _reservationMailSubject = string.Empty;
    private bool _produceDataExport = false;
    /// <summary>
    /// Data export uses its own enum, AutomaticDataExportProductionMode, and starts at
    /// OneFilePerDay.
    /// </summary>
    private AutomaticDataExportProductionMode _dataExportProductionMode = AutomaticDataExportProductionMode.OneFilePerDay;
    private string _filePathDataExport = string.Empty;
    private bool _produceIssuingReport = false;
    /// <summary>
    /// No initializer, so this starts as default(Controls4LetterConfigurationWindowEnum) with no
    /// bit set; callers add or clear individual flags with bitwise operators.
    /// </summary>
    private Controls4LetterConfigurationWindowEnum _enabledControls;

    public LetterConfigWindowManager()
    {
			// Takes the shared big size from PresentationLayerHelper, so this window matches the
			// other large secondary windows.
			base.Size = PresentationLayerHelper.cSecondaryWindowBigSize;
    }

    #region ILetterConfigWindowManager members

    /// <summary>
    ///  Name (port name) of the printer for printing the reservation, nonconformity letters and issuing report
    /// </summary>
    public virtual string LetterPrinter
    {
      get
      {
        // The Disposed check runs before the field read, so a reference kept past disposal throws
        // instead of handing back a value from a torn-down window.
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _letterPrinter;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        // The comparison goes through the getter, so it repeats the Disposed check. String !=
        // compares text by value, so assigning the same text again raises nothing, while assigning
        // null over the initial empty string counts as a change and stores null.
        if (value != LetterPrinter)
        {
          _letterPrinter = value;
          // The name passed here must match the property exactly, because handlers such as a
          // derived OnPropertyChanged switch on e.PropertyName.
          OnPropertyChanged(new PropertyChangedEventArgs("LetterPrinter"));
        }
      }
    }

    /// <summary>
    ///  Specifies whether to automatically produce a reservation letter
    /// </summary>
    public virtual bool ProduceReservationLetter
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _produceReservationLetter;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        // Example: setting true while the field is false stores true and raises one event; setting
        // true a second time raises nothing.
        if (value != ProduceReservationLetter)
        {
          _produceReservationLetter = value;
          OnPropertyChanged(new PropertyChangedEventArgs("ProduceReservationLetter"));
        }
      }
    }

    /// <summary>
    ///  Specifies when automatically producing if a reservation letter has to be produced
    /// </summary>
    public AutomaticLetterLabelProductionMode ReservationLetterProductionMode
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _reservationLetterProductionMode;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        // Enum values compare by their underlying number. Any value is stored without a range
        // check, including one that AutomaticLetterLabelProductionMode does not name.
        if (value != ReservationLetterProductionMode)
        {
          _reservationLetterProductionMode = value;
          // Only the mode property is named in the event; the matching ProduceReservationLetter
          // flag raises its own separate notification.
          OnPropertyChanged(new PropertyChangedEventArgs("ReservationLetterProductionMode"));
        }
      }
    }

    /// <summary>
    ///  Name of the Crystal Report file for reservation letters
    /// </summary>
    public virtual string ReservationLetterTemplate
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _reservationLetterTemplate;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        // The template name is stored as given, empty or null included; judging whether it names a
        // usable report is left to IsLetterConfigurationValid.
        if (value != ReservationLetterTemplate)
        {
          _reservationLetterTemplate = value;
          OnPropertyChanged(new PropertyChangedEventArgs("ReservationLetterTemplate"));
        }
      }
    }

    /// <summary>
    ///  Specifies whether to automatically produce a nonconformity letter
    /// </summary>
    public bool ProduceNonconformityLetter
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _produceNonconformityLetter;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        if (value != ProduceNonconformityLetter)
        {
          // Turning this flag on does not change any template or mode; those are held and notified
          // independently.
          _produceNonconformityLetter = value;
          OnPropertyChanged(new PropertyChangedEventArgs("ProduceNonconformityLetter"));
        }
      }
    }

    /// <summary>
    ///  Specifies when automatically producing if a nonconformity letter has to be produced
    /// </summary>
    public AutomaticLetterLabelProductionMode NonConformityLetterProductionMode
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _nonConformityLetterProductionMode;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        if (value != NonConformityLetterProductionMode)
        {
          // Unlike ReservationLetterProductionMode, this property can also hold
          // AtConformityChecking, which is its initial value.
          _nonConformityLetterProductionMode = value;
          OnPropertyChanged(new PropertyChangedEventArgs("NonConformityLetterProductionMode"));
        }
      }
    }

    /// <summary>
    ///  Specifies whether to automatically produce a nonconformity label
    /// </summary>
    public bool ProduceNonconformityLabel
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _produceNonconformityLabel;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        if (value != ProduceNonconformityLabel)
        {
          // The nonconformity label shares LabelPrinter and LabelTemplate with the reservation
          // label; only its flag and mode are its own.
          _produceNonconformityLabel = value;
          OnPropertyChanged(new PropertyChangedEventArgs("ProduceNonconformityLabel"));
        }
      }
    }

    /// <summary>
    ///  Specifies when automatically producing if a nonconformity label has to be produced
    /// </summary>
    public AutomaticLetterLabelProductionMode NonConformityLabelProductionMode
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _nonConformityLabelProductionMode;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        if (value != NonConformityLabelProductionMode)
        {
          _nonConformityLabelProductionMode = value;
          OnPropertyChanged(new PropertyChangedEventArgs("NonConformityLabelProductionMode"));
        }
      }
    }

    /// <summary>
    ///  Name of the Crystal Report file for nonconformity letters
    /// </summary>
    public string NonconformityLetterTemplate
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _nonconformityLetterTemplate;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        if (value != NonconformityLetterTemplate)
        {
          // An empty name here is a legal value; GetNonConformityLetterDefaultTemplate is the
          // member that supplies a default, not this setter.
          _nonconformityLetterTemplate = value;
          OnPropertyChanged(new PropertyChangedEventArgs("NonconformityLetterTemplate"));
        }
      }
    }

    /// <summary>
    ///  Specifies whether to automatically produce a nonconformity mail
    /// </summary>
    public virtual bool ProduceNonconformityMail
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _produceNonconformityMail;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        if (value != ProduceNonconformityMail)
        {
          // The flag is independent of NonconformityMailTemplate and NonconformityMailSubject,
          // which may stay empty while it is true.
          _produceNonconformityMail = value;
          OnPropertyChanged(new PropertyChangedEventArgs("ProduceNonconformityMail"));
        }
      }
    }

    /// <summary>
    ///  Specifies when automatically producing if a nonconformity mail has to be produced
    /// </summary>
    public AutomaticLetterLabelProductionMode NonconformityMailProductionMode
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _nonconformityMailProductionMode;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        if (value != NonconformityMailProductionMode)
        {
          _nonconformityMailProductionMode = value;
          OnPropertyChanged(new PropertyChangedEventArgs("NonconformityMailProductionMode"));
        }
      }
    }

    /// <summary>
    ///  Name of the Crystal Report file for nonconformity mails
    /// </summary>
    public virtual string NonconformityMailTemplate
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _nonconformityMailTemplate;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        if (value != NonconformityMailTemplate)
        {
          // Mail templates are kept apart from letter templates, so the same nonconformity can use
          // a different report for mail and for print.
          _nonconformityMailTemplate = value;
          OnPropertyChanged(new PropertyChangedEventArgs("NonconformityMailTemplate"));
        }
      }
    }

    /// <summary>
    ///  Subject line to use for nonconformity mails
    /// </summary>
    public virtual string NonconformityMailSubject
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _nonconformityMailSubject;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        // The subject is kept verbatim; an empty or whitespace-only subject is accepted by this
        // setter.
        if (value != NonconformityMailSubject)
        {
          _nonconformityMailSubject = value;
          OnPropertyChanged(new PropertyChangedEventArgs("NonconformityMailSubject"));
        }
      }
    }

    /// <summary>
    ///  Name (port name) of the printer for printing the reservation and nonconformity labels
    /// </summary>
    public virtual string LabelPrinter
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _labelPrinter;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        // Held separately from LetterPrinter, so letters and labels can be sent to different
        // ports.
        if (value != LabelPrinter)
        {
          _labelPrinter = value;
          OnPropertyChanged(new PropertyChangedEventArgs("LabelPrinter"));
        }
      }
    }

    /// <summary>
    ///  Specifies whether to automatically produce a reservation label
    /// </summary>
    public virtual bool ProduceLabel
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _produceLabel;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        if (value != ProduceLabel)
        {
          // This flag covers only the reservation label; the nonconformity label has its own
          // ProduceNonconformityLabel flag.
          _produceLabel = value;
          OnPropertyChanged(new PropertyChangedEventArgs("ProduceLabel"));
        }
      }
    }

    /// <summary>
    ///  Specifies when automatically producing if a reservation label has to be produced
    /// </summary>
    public AutomaticLetterLabelProductionMode LabelProductionMode
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _labelProductionMode;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        if (value != LabelProductionMode)
        {
          _labelProductionMode = value;
          OnPropertyChanged(new PropertyChangedEventArgs("LabelProductionMode"));
        }
      }
    }

    /// <summary>
    ///  Name of the Crystal Report file for reservation and nonconformity labels
    /// </summary>
    public virtual string LabelTemplate
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _labelTemplate;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        if (value != LabelTemplate)
        {
          // One template serves both reservation and nonconformity labels, so changing it affects
          // both.
          _labelTemplate = value;
          OnPropertyChanged(new PropertyChangedEventArgs("LabelTemplate"));
        }
      }
    }

    /// <summary>
    ///  Specifies whether to automatically produce a reservation mail
    /// </summary>
    public virtual bool ProduceReservationMail
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _produceReservationMail;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        if (value != ProduceReservationMail)
        {
          // Reservation mail uses ReservationMailTemplate and ReservationMailSubject; neither is
          // touched when this flag changes.
          _produceReservationMail = value;
          OnPropertyChanged(new PropertyChangedEventArgs("ProduceReservationMail"));
        }
      }
    }

    /// <summary>
    ///  Specifies when automatically producing if a reservation mail has to be produced
    /// </summary>
    public AutomaticLetterLabelProductionMode ReservationMailProductionMode
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _reservationMailProductionMode;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        if (value != ReservationMailProductionMode)
        {
          _reservationMailProductionMode = value;
          OnPropertyChanged(new PropertyChangedEventArgs("ReservationMailProductionMode"));
        }
      }
    }

    /// <summary>
    ///  Name of the Crystal Report file for reservation mails
    /// </summary>
    public virtual string ReservationMailTemplate
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _reservationMailTemplate;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        if (value != ReservationMailTemplate)
        {
          _reservationMailTemplate = value;
          // Changing the template raises only this name; the subject raises its own event.
          OnPropertyChanged(new PropertyChangedEventArgs("ReservationMailTemplate"));
        }
      }
    }

    /// <summary>
    ///  Subject line to use for reservation mails
    /// </summary>
    public virtual string ReservationMailSubject
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _reservationMailSubject;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        if (value != ReservationMailSubject)
        {
          _reservationMailSubject = value;
          OnPropertyChanged(new PropertyChangedEventArgs("ReservationMailSubject"));
        }
      }
    }

    /// <summary>
    ///  Specifies whether to automatically produce the data export
    /// </summary>
    public virtual bool ProduceDataExport
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _produceDataExport;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        if (value != ProduceDataExport)
        {
          _produceDataExport = value;
          // Raising this name lets a derived OnPropertyChanged react to the flag, for example by
          // toggling a bit in EnabledControls.
          OnPropertyChanged(new PropertyChangedEventArgs("ProduceDataExport"));
        }
      }
    }

    /// <summary>
    ///  Specifies when it should produce an automatic data export
    /// </summary>
    public AutomaticDataExportProductionMode DataExportProductionMode
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _dataExportProductionMode;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        if (value != DataExportProductionMode)
        {
          // Only the two AutomaticDataExportProductionMode values decide how export files are
          // split; the letter and label modes have no effect here.
          _dataExportProductionMode = value;
          OnPropertyChanged(new PropertyChangedEventArgs("DataExportProductionMode"));
        }
      }
    }

    /// <summary>
    ///  Name of the file to use with the automatic data export
    /// </summary>
    public virtual string FilePathDataExport
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        return _filePathDataExport;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        if (value != FilePathDataExport)
        {
          // The path is stored without checking that the folder or file exists.
          _filePathDataExport = value;
          OnPropertyChanged(new PropertyChangedEventArgs("FilePathDataExport"));
        }
      }
    }

    /// <summary>
    ///  Specifies whether to automatically produce the issuing report
    /// </summary>
    public virtual bool ProduceIssuingReport
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);
        // Issuing reports have no template or mode of their own here; this flag is the only
        // setting for them.
        return _produceIssuingReport;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        if (value != ProduceIssuingReport)
        {
          _produceIssuingReport = value;
          OnPropertyChanged(new PropertyChangedEventArgs("ProduceIssuingReport"));
        }
      }
    }

    /// <summary>
    ///  Used to define which controls in the window have to be enabled.
    /// </summary>
    public virtual Controls4LetterConfigurationWindowEnum EnabledControls
    {
      get
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        // Returns the whole flag set; callers test a single control with a bitwise AND against one
        // enum member.
        return _enabledControls;
      }
      set
      {
        if (this.Disposed)
          throw new ObjectDisposedException(this.GetType().Name);

        // The whole flag set is compared, so changing any one bit raises a single event named
        // EnabledControls rather than one per control.
        if (value != EnabledControls)
        {
          _enabledControls = value;
          OnPropertyChanged(new PropertyChangedEventArgs("EnabledControls"));
        }
      }
    }

    /// <summary>
    /// Once not disposed, this base version returns LetterConfigurationIsValid for every state of
    /// the properties; a derived class overrides it to run real checks.
    /// </summary>
    public virtual LetterConfigurationValidityEnum IsLetterConfigurationValid()
    {
      if (this.Disposed)
        throw new ObjectDisposedException(this.GetType().Name);

      return LetterConfigurationValidityEnum.LetterConfigurationIsValid;
    }

    /// <summary>
    /// An empty string here means no default template is known; the four getters below behave the
    /// same way, and a derived class overrides them to look up real defaults.
    /// </summary>
    public virtual string GetReservationLetterDefaultTemplate()
    {
      if (this.Disposed)
        throw new ObjectDisposedException(this.GetType().Name);

      return string.Empty;
    }

    /// <summary>
    /// Label default shared by reservation and nonconformity labels, matching the single
    /// LabelTemplate property.
    /// </summary>
    public virtual string GetLabelDefaultTemplate()
    {
      if (this.Disposed)
        throw new ObjectDisposedException(this.GetType().Name);

      return string.Empty;
    }

    public virtual string GetNonConformityLetterDefaultTemplate()
    {
      if (this.Disposed)
        throw new ObjectDisposedException(this.GetType().Name);

      return string.Empty;
    }

    /// <summary>
    /// Mail defaults are asked for separately from letter defaults, one getter per kind of output.
    /// </summary>
    public virtual string GetReservationMailDefaultTemplate()
    {
      if (this.Disposed)
        throw new ObjectDisposedException(this.GetType().Name);

      return string.Empty;
    }

    public virtual string GetNonconformityMailDefaultTemplate()
    {
      if (this.Disposed)
        throw new ObjectDisposedException(this.GetType().Name);

      return string.Empty;
    }

    #endregion
  }
}

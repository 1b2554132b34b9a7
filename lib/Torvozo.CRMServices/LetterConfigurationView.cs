using System;
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    /// <summary>
    /// What is produced for orders, when, on which printer and from which template: the
    /// reservation and nonconformity letters, the labels, the reservation and nonconformity mails,
    /// the data export and the issuing report.
    /// </summary>
    [Serializable]
    public class LetterConfigurationView : BaseView
    {
        public string LetterPrinter { get; set; }
        public bool ProduceReservationLetter { get; set; }
        public AutomaticLetterLabelProductionModeEnum ReservationLetterProductionMode { get; set; }
        public string ReservationLetterTemplate { get; set; }
        public bool ProduceNonconformityLetter { get; set; }
        public AutomaticLetterLabelProductionModeEnum NonConformityLetterProductionMode { get; set; }
        public string NonconformityLetterTemplate { get; set; }
        public bool ProduceNonconformityLabel { get; set; }
        public AutomaticLetterLabelProductionModeEnum NonConformityLabelProductionMode { get; set; }
        public string LabelPrinter { get; set; }
        public bool ProduceLabel { get; set; }
        public AutomaticLetterLabelProductionModeEnum LabelProductionMode { get; set; }
        public string LabelTemplate { get; set; }
        public bool ProduceReservationMail { get; set; }
        public AutomaticLetterLabelProductionModeEnum ReservationMailProductionMode { get; set; }
        public string ReservationMailTemplate { get; set; }
        public string ReservationMailSubject { get; set; }
        public bool ProduceNonConformityMail { get; set; }
        public AutomaticLetterLabelProductionModeEnum NonConformityMailProductionMode { get; set; }
        public string NonConformityMailTemplate { get; set; }
        public string NonConformityMailSubject { get; set; }
        public bool ProduceDataExport { get; set; }
        public AutomaticDataExportProductionModeEnum DataExportProductionMode { get; set; }
        public string FilePathDataExport { get; set; }
        public bool ProduceIssuingReport { get; set; }
    }

    /// <summary>
    /// The result of the check of a letter configuration and the message that tells why.
    /// </summary>
    [Serializable]
    public class LetterConfigurationValidationView : BaseView
    {
        public LetterConfigurationValidationValueEnum Value { get; set; }
        public string Message { get; set; }
    }
}

using System;
using System.Resources;
using System.Windows.Forms;
using Torvozo.Application;
using Torvozo.Services;
using Torvozo.Resources;
using TorvoZo.Resources;
using Torvozo.Resources.Order;
using TorvoZo.Windows.Forms;
using Torvozo.Resources.Contract;
using TorvoZo.Resources.CashDeskServices;
using Torvozo.CRMServices;
using Torvozo.Helpers;

using Torvozo.PresentationLayer;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Bit flags: values must stay powers of two so that they can be combined; None is zero.
    /// </summary>
    [Flags]
    public enum Controls4LetterConfigurationWindowEnum
    {
        None = 0,
        AutomaticDataExportProduction = 1
    }

    /// <summary>
    /// Settings for automatically producing letters, labels, e-mails and data exports, plus the
    /// checks and default templates for them.
    /// </summary>
    internal interface ILetterConfigWindowManager : ISecondaryWindowManager
    {

        /// <summary>
        /// The letter printer name
        /// </summary>
        string LetterPrinter { get; set; }

        /// <summary>
        /// ProduceReservationLetter
        /// </summary>
        bool ProduceReservationLetter { get; set; }

        /// <summary>
        /// The reservation report production mode
        /// </summary>
        AutomaticLetterLabelProductionMode ReservationLetterProductionMode { get; set; }

        /// <summary>
        /// The delivery letter report
        /// </summary>
        string ReservationLetterTemplate { get; set; }

        /// <summary>
        /// Produce Nonconformity letter
        /// </summary>
        bool ProduceNonconformityLetter { get; set; }

        /// <summary>
        /// The fail reservation report production mode
        /// </summary>
        AutomaticLetterLabelProductionMode NonConformityLetterProductionMode { get; set; }


        /// <summary>
        /// Produce Nonconformity Label
        /// </summary>
        bool ProduceNonconformityLabel { get; set; }

        /// <summary>
        /// The fail reservation report production mode
        /// </summary>
        AutomaticLetterLabelProductionMode NonConformityLabelProductionMode { get; set; }

        /// <summary>
        /// The Non conformity letter report to be printed
        /// </summary>
        string NonconformityLetterTemplate { get; set; }


        /// <summary>
        /// Is producing mail enabled;
        /// </summary>
        bool ProduceNonconformityMail { get; set; }

        /// <summary>
        /// Production mode for mail
        /// </summary>
        AutomaticLetterLabelProductionMode NonconformityMailProductionMode { get; set; }

        /// <summary>
        /// Template used for mail
        /// </summary>
        string NonconformityMailTemplate { get; set; }

        /// <summary>
        /// NonconformityMailSubject
        /// </summary>
        string NonconformityMailSubject { get; set; }

        /// <summary>
        /// The sticking labels printer
        /// </summary>
        string LabelPrinter { get; set; }

        /// <summary>
        /// Produce sticking labels
        /// </summary>
        bool ProduceLabel { get; set; }

        /// <summary>
        /// The sticking labels report generation mode
        /// </summary>
        AutomaticLetterLabelProductionMode LabelProductionMode { get; set; }

        /// <summary>
        /// The sticking labels report name
        /// </summary>
        string LabelTemplate { get; set; }

        /// <summary>
        /// the service reservation configuration to automatically produce an email
        /// </summary>
        bool ProduceReservationMail { get; set; }

        /// <summary>
        /// The reservation mail production the mode
        /// </summary>
        AutomaticLetterLabelProductionMode ReservationMailProductionMode { get; set; }

        /// <summary>
        /// The reservation mail template
        /// </summary>
        string ReservationMailTemplate { get; set; }

        /// <summary>
        /// The reservation mail subject
        /// </summary>
        string ReservationMailSubject { get; set; }

        /// <summary>
        /// the service reservation configuration to automatically produce an data export
        /// </summary>
        bool ProduceDataExport { get; set; }

        /// <summary>
        /// The dataExport production the mode
        /// </summary>
        AutomaticDataExportProductionMode DataExportProductionMode { get; set; }

        /// <summary>
        /// Location where data export files are written; FilePathDataExportIsNotValid is the
        /// validity result reserved for it.
        /// </summary>
        string FilePathDataExport { get; set; }

        /// <summary>
        /// Define which Controls are enabled
        /// </summary>
        Controls4LetterConfigurationWindowEnum EnabledControls { get; set; }

        /// <summary>
        /// Set/Get if the issuing report have to be generated
        /// </summary>
        bool ProduceIssuingReport { get; set; }

        /// <summary>
        /// Check if all the letter config data is valid;
        /// </summary>
        /// <returns></returns>
        LetterConfigurationValidityEnum IsLetterConfigurationValid();

        /// <summary>
        /// Gets the reservation letter default template.
        /// </summary>
        /// <returns></returns>
        string GetReservationLetterDefaultTemplate();

        /// <summary>
        /// Gets the labels default template.
        /// </summary>
        /// <returns></returns>
        string GetLabelDefaultTemplate();

        /// <summary>
        /// Gets the nonconformity letter default template.
        /// </summary>
        /// <returns></returns>
        string GetNonConformityLetterDefaultTemplate();

        /// <summary>
        /// Gets the reservation mail default template.
        /// </summary>
        /// <returns></returns>
        string GetReservationMailDefaultTemplate();

        /// <summary>
        /// Gets the nonconformity mail default template.
        /// </summary>
        /// <returns></returns>
        string GetNonconformityMailDefaultTemplate();
    }

    /// <summary>
    /// Chooses how export output is split into files: one file per day, or one file per day and per
    /// batch.
    /// </summary>
    public enum AutomaticDataExportProductionMode
    {
        OneFilePerDay,
        OneFilePerDayAndBatch
    }

    /// <summary>
    /// The point at which a letter, label or mail is produced: after each reservation, at the end
    /// of the batch, or when conformity is checked.
    /// </summary>
    public enum AutomaticLetterLabelProductionMode
    {
        AfterEachReservation,
        AtTheEndOfTheBatch,
        AtConformityChecking
    }

    /// <summary>
    /// Validity outcomes; each member names the setting that failed, and only the first member
    /// means the configuration is usable.
    /// </summary>
    public enum LetterConfigurationValidityEnum
    {
        LetterConfigurationIsValid,
        LetterPrinterIsNotValid,
        ReservationLetterTemplateIsNotValid,
        NonconformityLetterTemplateIsNotValid,
        NonconformityMailTemplateIsNotValid,
        LabelPrinterIsNotValid,
        LabelTemplateIsNotValid,
        ReservationMailTemplateIsNotValid,
        FilePathDataExportIsNotValid
    }
}

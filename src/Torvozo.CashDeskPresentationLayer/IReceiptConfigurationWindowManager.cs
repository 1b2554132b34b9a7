namespace Torvozo.CashDeskPresentationLayer
{
    using System;
    using System.ComponentModel;
    using TorvoZo.Resources.CashDeskServices;
    using TorvoZo.Windows.Forms;
    using System.Windows.Forms;

    /// <summary>
    /// Manages ReceiptConfigurationWindow.
    /// </summary>
    public interface IReceiptConfigurationWindowManager
        : ISecondaryWindowManager, IWindowManager, INotifyPropertyChanged, IDisposable
    {
        #region Public Properties

        /// <summary>
        /// Gets or sets the automatic configurations.
        /// </summary>
        ReceiptItemConfiguration[] AutomaticConfigurations
        {
            // Automatic and on demand receipts are kept in separate lists, each with its own
            // validity value.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the configurations on demand.
        /// </summary>
        ReceiptItemConfiguration[] OnDemandConfigurations
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the comment.
        /// </summary>
        string Comment
        {
            // Checked on its own, with CommentIsNotValid reported separately from the receipt
            // lists.
            get;
            set;
        }

        /// <summary>
        /// Gets or seta the configuration model.
        /// </summary>
        ReceiptItemConfiguration ConfigurationModel
        {
            // A template entry whose printer, template, context and capture modes are drawn from
            // the Available lists below.
            get;
            set;
        }

        /// <summary>
        /// Gets the available printers.
        /// </summary>
        OneToOneRelationStruct[] AvailablePrinters
        {
            get;
            set;
        }

        /// <summary>
        /// Gets the available templates.
        /// </summary>
        OneToOneRelationStruct[] AvailableTemplates
        {
            get;
            set;
        }

        /// <summary>
        /// Gets the available contexts.
        /// </summary>
        OneToOneRelationStruct[] AvailableContexts
        {
            get;
            set;
        }

        /// <summary>
        /// Gets the available addressee capture modes.
        /// </summary>
        OneToOneRelationStruct[] AvailableAddresseeCaptureModes
        {
            get;
            set;
        }

        /// <summary>
        /// Gets the available comment capture modes.
        /// </summary>
        OneToOneRelationStruct[] AvailableCommentCaptureModes
        {
            get;
            set;
        }

        #endregion

        #region Public Functions

        /// <summary>
        /// Gets the receipt configuration validity.
        /// </summary>
        /// <returns>The validity status of the receipt configuration.</returns>
        ReceiptConfigurationValidityEnum IsReceiptConfigurationValid();

        #endregion

    }

    /// <summary>
    /// Describes the receipt configuration validity.
    /// </summary>
    public enum ReceiptConfigurationValidityEnum
    {
        /// <summary>
        /// All is Ok.
        /// </summary>
        ReceiptConfigurationIsValid,
        /// <summary>
        /// Automatic configuration validity.
        /// </summary>
        AutomaticReceiptIsNotValid,
        /// <summary>
        /// OnDemand configuration validity.
        /// </summary>
        OnDemandReceiptIsNotValid,
        /// <summary>
        /// Comment validity.
        /// </summary>
        CommentIsNotValid,
        InvalidValues,
        ConfigurationModificationRefused,
        ShiftManagingModificationRefused,
        Valid,
    }
}

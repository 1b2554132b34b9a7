namespace Torvozo.CashDeskPresentationLayer
{
    using System;
    using System.ComponentModel;
    using TorvoZo.Resources.CashDeskServices;
    using TorvoZo.Windows.Forms;
    using System.Windows.Forms;

    using Torvozo.PresentationLayer;

    /// <summary>
    /// Manages MoneyWindow.
    /// </summary>
    public interface IMoneyWindowManager
        : ISecondaryWindowManager, IWindowManager, INotifyPropertyChanged, IDisposable
    {
        #region Public Properties

        /// <summary>
        /// Gets or sets a MoneyMovementTypeEnum.
        /// </summary>
        MoneyMovementTypeEnum MoneyMovementType
        {
            // The movement type decides which kind of money operation this window builds, from
            // plain movements to overage or shortage corrections.
            get;
            set;
        }

        /// <summary>
        /// Gets the available payment types.
        /// </summary>
        OneToOneRelationStruct[] AvailablePaymentTypes
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets a OneToOneRelationStruct for selected payment type.
        /// </summary>
        OneToOneRelationStruct PaymentType
        {
            // Expected to be one of the entries in AvailablePaymentTypes, which lists the choices
            // offered.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the number of this payment's documents.
        /// </summary>
        int DocumentCount
        {
            // Whether this count is shown at all is reported by IsDocumentCountVisible.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the amount of the payment operation.
        /// </summary>
        decimal Amount
        {
            // Checked by IsMoneyValid, which reports AmountIsNotValid when the amount breaks the
            // validity rules.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets a value to fill Comment property on created Operation.
        /// </summary>
        string Comment
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the money movements of the shift, listed in the window.
        /// </summary>
        OneToOneRelationStruct[] MoneyMovements
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the enabled actions to deal with money in that window.
        /// </summary>
        EnabledActions4MoneyWindowEnum EnabledActions
        {
            // Settable, so the caller can change which money actions are allowed while the window
            // is open.
            get;
            set;
        }
        #endregion

        #region Public Functions

        /// <summary>
        /// Gets the money validity according to validity rules.
        /// </summary>
        /// <returns>The money validity.</returns>
        MoneyValidityEnum IsMoneyValid();

        /// <summary>
        /// Tells if the number document control is visible or not.
        /// </summary>
        /// <returns></returns>
        bool IsDocumentCountVisible();

        #endregion
    }
}

namespace Torvozo.CashDeskPresentationLayer
{
    using System;
    using System.ComponentModel;
    using TorvoZo.Resources.CashDeskServices;
    using TorvoZo.Windows.Forms;
    using System.Windows.Forms;

    /// <summary>
    /// Manages TransactionFilterWindow.
    /// </summary>
    public interface ITransactionFilterWindowManager
        : ISecondaryWindowManager, IWindowManager, INotifyPropertyChanged, IDisposable
    {
        #region Public Properties
        /// <summary>
        /// Gets or sets a value which indicates if number is indifferent or not.
        /// </summary>
        bool IndifferentNumber
        {
            // When set, the Number value is not used as a filter criterion.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the number value.
        /// </summary>
        int Number
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets a value which indicates if amount is indifferent or not.
        /// </summary>
        bool IndifferentAmount
        {
            // When set, the Amount value is not used as a filter criterion.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the amount value.
        /// </summary>
        decimal Amount
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the amount label.
        /// </summary>
        string AmountLabel
        {
            get;
            set;
        }
        /// <summary>
        /// Gets or sets the enabled control flags.
        /// </summary>
        Controls4TransactionFilterWindowEnum EnabledControls
        {
            // Flag values, so several filter controls can be enabled at once.
            get;
            set;
        }

        #endregion
    }
}

namespace Torvozo.CashDeskPresentationLayer
{
    using System;
    using System.ComponentModel;
    using System.Data;
    using TorvoZo.Resources.CashDeskServices;
    using TorvoZo.Windows.Forms;
    using System.Windows.Forms;

    /// <summary>
    /// Manages ShiftHistoryWindow.
    /// </summary>
    public interface IShiftHistoryWindowManager
        : ISecondaryWindowManager, IWindowManager, INotifyPropertyChanged, IDisposable
    {
        #region Public Events

        /// <summary>
        /// On object table changed, shift total and totals by payment types update is needed.
        /// </summary>
        event EventHandler ObjectTableChanged;

        /// <summary>
        /// On object table refreshing.
        /// </summary>
        event EventHandler ObjectTableRefreshing;

        /// <summary>
        /// On object table refreshed.
        /// </summary>
        event EventHandler ObjectTableRefreshed;

        #endregion

        #region Public Properties

        /// <summary>
        /// Gets or sets the object table.
        /// </summary>
        DataTable ObjectTable
        {
            // The grid works from this table, while Operations and Filters hold the model lists
            // behind it.
            get;
            set;
        }

        /// <summary>
        /// Gets the operations list.
        /// </summary>
        BindingList<Operation> Operations
        {
            get;
        }

        /// <summary>
        /// Gets the filters to be applied on operations list.
        /// </summary>
        BindingList<Filter> Filters
        {
            get;
        }

        /// <summary>
        /// Gets the actions description to be display on ActionsPad.
        /// </summary>
        ActionPad ShiftHistoryPad
        {
            get;
        }

        /// <summary>
        /// Gets or sets the enabled actions.
        /// </summary>
        EnabledActions4ShiftHistoryWindowEnum EnabledActions
        {
            get;
            set;
        }

        #endregion

        #region Public Functions

        #region Display details

        /// <summary>
        /// Displays transaction details.
        /// </summary>
        /// <param name="transactionId">Transaction identifier string.</param>
        void ShowTransactionDetails(string transactionId);

        /// <summary>
        /// Displays operation details.
        /// </summary>
        /// <param name="transactionId">Transaction identifier string.</param>
        /// <param name="operationId">Operation identifier string.</param>
        void ShowOperationDetails(string transactionId, string operationId);

        /// <summary>
        /// Displays filtering criteria.
        /// </summary>
        /// <param name="filterId">Filter identifier string.</param>
        /// <returns>True if criteria are modified, otherwise false.</returns>
        bool ShowFilter(string filterId);

        #endregion

        #region Actions

        /// <summary>
        /// Resets filtering criteria.
        /// </summary>
        void ResetFilter();

        /// <summary>
        /// Refreshes the data operations list.
        /// </summary>
        void RefreshData();

        /// <summary>
        /// Formats the unit price.
        /// </summary>
        /// <param name="amount">Amount to be formatted.</param>
        /// <returns>Formatted amount.</returns>
        string FormatUnitPrice(decimal amount);

        /// <summary>
        /// Cancels operation.
        /// </summary>
        /// <param name="operationId">Operation identifier string.</param>
        void CancelOperation(string operationId);

        /// <summary>
        /// Cancels transaction.
        /// </summary>
        /// <param name="transactionId">Transaction identifier string.</param>
        void CancelTransaction(string transactionId);

        /// <summary>
        /// Updates selected operation.
        /// </summary>
        /// <param name="transactionId">Transaction identifier string.</param>
        /// <param name="operationId">Operation identifier string.</param>
        /// <param name="isProductOperation">Defines if operation is a product operation.</param>
        void UpdateSelectedOperation(string transactionId, string operationId, bool isProductOperation);

        #endregion

        #endregion
    }
}

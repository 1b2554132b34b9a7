using System;
using System.ComponentModel;
using System.Data;

using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>data contained by operation window manager</summary>
    public class ShiftHistoryWindowManager : SecondaryWindowManager, IShiftHistoryWindowManager
    {
        #region Fields

        /// <summary>
        /// Backing store for EnabledActions; it starts as None (0), so no shift history action is
        /// enabled until a value is assigned.
        /// </summary>
        private EnabledActions4ShiftHistoryWindowEnum _enabledActions;

        #endregion

        #region Constructors

        /// <summary>initializes a new instance of this class</summary>
        public ShiftHistoryWindowManager()
            : base()
        {
        }

        #endregion

        #region IShiftHistoryWindowManager implementation

        /// <summary>Gets or sets a value indicating whether or not adjustments (changes)
        /// will be cancelled.</summary>
        public virtual bool IsProductsCanceled
        {
            get
            {
                // Every member checks Disposed first, so any use of a disposed manager throws
                // ObjectDisposedException rather than returning a default.
                if (Disposed) throw new ObjectDisposedException(this.GetType().Name);

                // The getter always returns false and the setter below stores nothing, so reading
                // back after a set still gives false.
                return false;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(this.GetType().Name);
            }
        }

        /// <summary>gets or sets a data table</summary>
        public virtual DataTable ObjectTable
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(this.GetType().Name);

                // The getter always returns null, so a bound view must handle a missing table.
                return null;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(this.GetType().Name);

                // The setter keeps no value but still raises ObjectTableChanged so subscribers
                // redraw; each set raises it, even when the value is the same.
                OnObjectTableChanged(EventArgs.Empty);  // to refresh gui
            }
        }

        public virtual BindingList<Operation> Operations
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(this.GetType().Name);

                // Always null here, so a view binding to this list must cope with having no rows.
                return null;
            }
        }

        public virtual BindingList<Filter> Filters
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(this.GetType().Name);

                // Always null here, so a view binding to this list must cope with having no
                // filters.
                return null;
            }
        }

        public virtual ActionPad ShiftHistoryPad
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(this.GetType().Name);

                // Always null here, so a view must cope with having no action pad.
                return null;
            }
        }

        public virtual EnabledActions4ShiftHistoryWindowEnum EnabledActions
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(this.GetType().Name);

                return _enabledActions;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(this.GetType().Name);

                // PropertyChanged is raised only on a real change, so setting the same flags twice
                // gives a single notification.
                if (this.EnabledActions != value)
                {
                    _enabledActions = value;
                    // The property name is given as a literal and must match "EnabledActions"
                    // exactly, or bindings will not refresh.
                    OnPropertyChanged(new PropertyChangedEventArgs("EnabledActions"));
                }
            }
        }

        /// <summary>occurs when object table changed</summary>
        public event EventHandler ObjectTableChanged;

        /// <summary>occurs when object table will refresh</summary>
        public event EventHandler ObjectTableRefreshing;

        /// <summary>occurs when object table refreshed</summary>
        public event EventHandler ObjectTableRefreshed;

        /// <summary>show a transaction details</summary>
        public virtual void ShowTransactionDetails(string transactionId)
        {
            if (Disposed) throw new ObjectDisposedException(this.GetType().Name);
        }

        /// <summary>show an operation details</summary>
        public virtual void ShowOperationDetails(string transactionId, string operationId)
        {
            if (Disposed) throw new ObjectDisposedException(this.GetType().Name);
        }

        /// <summary>show a filter window</summary>
        /// <param name="filterId">filter id</param>
        /// <return>true if OK is clicked, false otherwise</return>
        public virtual bool ShowFilter(string filterId)
        {
            if (Disposed) throw new ObjectDisposedException(this.GetType().Name);

            // Always returns false, which callers read as the filter dialog not confirmed with OK.
            return false;
        }

        /// <summary>reset filter</summary>
        public virtual void ResetFilter()
        {
            if (Disposed) throw new ObjectDisposedException(this.GetType().Name);
        }

        /// <summary>refresh data</summary>
        public virtual void RefreshData()
        {
            if (Disposed) throw new ObjectDisposedException(this.GetType().Name);
        }

        /// <summary>format a unit price</summary>
        public virtual string FormatUnitPrice(decimal amount)
        {
            if (Disposed) throw new ObjectDisposedException(this.GetType().Name);

            // Returns null for every amount, so a caller that shows the result must allow for no
            // text.
            return null;
        }

        /// <summary>cancel an operation</summary>
        /// <param name="operationId">an operation id</param>
        public virtual void CancelOperation(string operationId)
        {
            if (Disposed) throw new ObjectDisposedException(this.GetType().Name);
        }

        /// <summary>cancel an transaction</summary>
        /// <param name="operationId">an transaction id</param>
        public virtual void CancelTransaction(string operationId)
        {
            if (Disposed) throw new ObjectDisposedException(this.GetType().Name);
        }

        /// <summary>updates the selected operation in case the table changed (maybe the selected row moved)</summary>
        /// <param name="transactionId">transaction id of the operation to update</param>
        /// <param name="operationId">operation id of the operation to update</param>
        /// <param name="isProductOperation">true if the transaction update was induced by an product operation, 
        /// false if it was caused by an process operation</param>
        public virtual void UpdateSelectedOperation(string transactionId, string operationId, bool isProductOperation)
        {
            if (Disposed) throw new ObjectDisposedException(this.GetType().Name);
        }

        /// <summary>occurs when object table changed</summary>
        /// <param name="e">event args</param>
        public virtual void OnObjectTableChanged(EventArgs e)
        {
            if (Disposed) throw new ObjectDisposedException(this.GetType().Name);

            // With no subscribers the event field is null and the raise is skipped.
            if (ObjectTableChanged != null) ObjectTableChanged(this, e);  // post events
        }

        /// <summary>occurs when object table will refresh</summary>
        /// <param name="e">event args</param>
        public virtual void OnObjectTableRefreshing(EventArgs e)
        {
            if (Disposed) throw new ObjectDisposedException(this.GetType().Name);

            if (ObjectTableRefreshing != null) ObjectTableRefreshing(this, e);  // post events
        }

        /// <summary>occurs when object table refreshed</summary>
        /// <param name="e">event args</param>
        public virtual void OnObjectTableRefreshed(EventArgs e)
        {
            if (Disposed) throw new ObjectDisposedException(this.GetType().Name);

            if (ObjectTableRefreshed != null) ObjectTableRefreshed(this, e);  // post events
        }

        #endregion // IShiftHistoryWindowManager implementation
    }
}

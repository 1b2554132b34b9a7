/*
 * Wraps a TransactionView as an editable storable object for the cash desk's object pads. Each
 * setter writes through to the wrapped view only when the value changes, then raises
 * PropertyChanged and signals that a save is needed. Retrieve reloads the view from
 * TransactionServiceManager by Id. Static helpers copy a Transaction or a TransactionView into new
 * TransactionView or ShortView objects. A static id shared by all instances remembers which object
 * to select after a save.
 */
using System;
using Torvozo.CashDeskServices;
using Torvozo.PresentationLayer;
using System.ComponentModel;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.Services;
using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskApplication
{
    internal class Transaction : StorableObject, INotifyPropertyChanged
    {
        /// <summary>
        /// Static, so one value is shared by every Transaction and by the object pad manager, which
        /// reads and writes it through LastUpdatedObjectId.
        /// </summary>
        private static string _lastSavedObjectIdToSelect = null;
        private readonly Torvozo.Services.LoginView _login;
        private readonly IWindowManager _windowManagerOwner = null;
        private TransactionView _transactionView;


        internal static string LastSavedObjectIdToSelect
        {
            get
            {
                return _lastSavedObjectIdToSelect;
            }
            set
            {
                _lastSavedObjectIdToSelect = value;
            }
        }


        public Transaction(IWindowManager windowManagerOwner, Torvozo.Services.LoginView login, TransactionView transactionView)
        {
            _login = login;
            _windowManagerOwner = windowManagerOwner;
            // A null view is replaced by an empty one so the property getters never dereference
            // null.
            _transactionView = transactionView ?? new TransactionView();
        }

        /// <summary>
        /// Read-only here; the id changes only when Retrieve replaces the wrapped view.
        /// </summary>
        public string Id
        {
            get
            {
                return _transactionView.Id;
            }
        }

        public string TransactionNumber
        {
            get
            {
                return _transactionView.TransactionNumber;
            }
            set
            {
                // All setters follow one pattern. An unchanged value raises nothing. Otherwise the
                // view is updated first, then PropertyChanged, then the save request, so listeners
                // already read the new value.
                if (value != this.TransactionNumber)
                {
                    _transactionView.TransactionNumber = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("TransactionNumber"));
                }
            }
        }

        public DateTime TransactionDate
        {
            get
            {
                return _transactionView.TransactionDate;
            }
            set
            {
                // DateTime comparison here is by value, so setting the same instant again raises
                // no event.
                if (value != this.TransactionDate)
                {
                    _transactionView.TransactionDate = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("TransactionDate"));
                }
            }
        }

        public decimal Amount
        {
            get
            {
                return _transactionView.Amount;
            }
            set
            {
                // Decimal equality ignores trailing zeros, so changing 10.0 to 10.00 counts as
                // unchanged.
                if (value != this.Amount)
                {
                    _transactionView.Amount = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("Amount"));
                }
            }
        }

        public string SaleProfileId
        {
            get
            {
                return _transactionView.SaleProfileId;
            }
            set
            {
                if (value != this.SaleProfileId)
                {
                    _transactionView.SaleProfileId = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("SaleProfileId"));
                }
            }
        }

        public string CashDeskId
        {
            get
            {
                return _transactionView.CashDeskId;
            }
            set
            {
                if (value != this.CashDeskId)
                {
                    _transactionView.CashDeskId = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("CashDeskId"));
                }
            }
        }

        public string UserId
        {
            get
            {
                return _transactionView.UserId;
            }
            set
            {
                if (value != this.UserId)
                {
                    _transactionView.UserId = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("UserId"));
                }

            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            if (this.PropertyChanged != null)
            {
                this.PropertyChanged(this, e);
            }
            // The save request is raised on every change, even when no PropertyChanged handler is
            // attached.
            this.OnSaveRequired(EventArgs.Empty);
        }

        public override object UniqueId
        {
            get
            {
                // UniqueId is the view's Id string, or null when the view carries no id.
                return this.Id;
            }
        }

        public override void Retrieve()
        {
            // Replaces the whole wrapped view, so edits made through the setters and not yet saved
            // are discarded. If the service returns nothing, an empty view takes its place and Id
            // becomes that empty view's Id.
            _transactionView = (TransactionView)TransactionServiceManager.MyInstance.GetFullView(_login, this.Id);
            if (_transactionView == null)
            {
                _transactionView = new TransactionView();
            }
        }

        public override string ToString()
        {
            // The text comes from the view's StringRepresentation, as set by the service or by
            // TransactionToTransactionView.
            return _transactionView.StringRepresentation;
        }

        internal static TransactionView TransactionToTransactionView(Transaction transaction)
        {
            if (transaction == null)
                return null;

            // Builds a new view from the public properties. Members not copied here, such as
            // OrderId, keep the new view's default values.
            TransactionView transactionView = new TransactionView();
            transactionView.Id = transaction.Id;
            transactionView.StringRepresentation = transaction.ToString();
            transactionView.TransactionNumber = transaction.TransactionNumber;
            transactionView.TransactionDate = transaction.TransactionDate;
            transactionView.Amount = transaction.Amount;
            transactionView.SaleProfileId = transaction.SaleProfileId;
            transactionView.CashDeskId = transaction.CashDeskId;
            transactionView.UserId = transaction.UserId;

            return transactionView;
        }


        /// <summary>
        /// Both ShortName and StringRepresentation receive the same text from the view's ToString.
        /// </summary>
        internal static ShortView TransactionViewToShortView(TransactionView transaction)
        {
            if (transaction == null)
            {
                return null;
            }
            ShortView shortView = new ShortView();
            shortView.Id = transaction.Id;
            shortView.ShortName = transaction.ToString();
            shortView.StringRepresentation = transaction.ToString();
            return shortView;
        }

        /// <summary>
        /// Same mapping for a wrapped Transaction, whose ToString returns the wrapped view's
        /// StringRepresentation.
        /// </summary>
        internal static ShortView TransactionToShortView(Transaction transaction)
        {
            if (transaction == null)
            {
                return null;
            }
            ShortView shortView = new ShortView();
            shortView.Id = transaction.Id;
            shortView.ShortName = transaction.ToString();
            shortView.StringRepresentation = transaction.ToString();
            return shortView;
        }
    }
}

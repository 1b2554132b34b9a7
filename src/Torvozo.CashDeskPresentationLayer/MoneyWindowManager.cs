namespace Torvozo.CashDeskPresentationLayer
{
    using System;
    using System.ComponentModel;
    using TorvoZo.Windows.Forms;

    /// <summary>
    /// Provides the money window (pay-ins, pay-outs and corrections of the cash drawer) with its
    /// data. Every member refuses use after disposal; the values are kept as set and each set
    /// raises PropertyChanged with the property's name.
    /// </summary>
    public class MoneyWindowManager : SecondaryWindowManager, IMoneyWindowManager
    {
        #region Fields

        private MoneyMovementTypeEnum _moneyMovementType;
        private OneToOneRelationStruct[] _availablePaymentTypes;
        private OneToOneRelationStruct _paymentType;
        private int _documentCount;
        private decimal _amount;
        private string _comment = string.Empty;
        private EnabledActions4MoneyWindowEnum _enabledActions;
        private OneToOneRelationStruct[] _moneyMovements;

        #endregion

        public MoneyWindowManager()
            : base()
        {
        }

        private void ThrowIfDisposed()
        {
            if (Disposed)
            {
                throw new ObjectDisposedException(GetType().Name);
            }
        }

        #region IMoneyWindowManager Members

        public virtual MoneyMovementTypeEnum MoneyMovementType
        {
            get { ThrowIfDisposed(); return _moneyMovementType; }
            set { ThrowIfDisposed(); _moneyMovementType = value; OnPropertyChanged(new PropertyChangedEventArgs("MoneyMovementType")); }
        }

        public virtual OneToOneRelationStruct[] AvailablePaymentTypes
        {
            get { ThrowIfDisposed(); return _availablePaymentTypes; }
            set { ThrowIfDisposed(); _availablePaymentTypes = value; OnPropertyChanged(new PropertyChangedEventArgs("AvailablePaymentTypes")); }
        }

        public virtual OneToOneRelationStruct PaymentType
        {
            get { ThrowIfDisposed(); return _paymentType; }
            set { ThrowIfDisposed(); _paymentType = value; OnPropertyChanged(new PropertyChangedEventArgs("PaymentType")); }
        }

        public virtual int DocumentCount
        {
            get { ThrowIfDisposed(); return _documentCount; }
            set { ThrowIfDisposed(); _documentCount = value; OnPropertyChanged(new PropertyChangedEventArgs("DocumentCount")); }
        }

        public virtual decimal Amount
        {
            get { ThrowIfDisposed(); return _amount; }
            set { ThrowIfDisposed(); _amount = value; OnPropertyChanged(new PropertyChangedEventArgs("Amount")); }
        }

        public virtual string Comment
        {
            get { ThrowIfDisposed(); return _comment; }
            set { ThrowIfDisposed(); _comment = value; OnPropertyChanged(new PropertyChangedEventArgs("Comment")); }
        }

        public virtual OneToOneRelationStruct[] MoneyMovements
        {
            get { ThrowIfDisposed(); return _moneyMovements; }
            set { ThrowIfDisposed(); _moneyMovements = value; OnPropertyChanged(new PropertyChangedEventArgs("MoneyMovements")); }
        }

        public virtual EnabledActions4MoneyWindowEnum EnabledActions
        {
            get { ThrowIfDisposed(); return _enabledActions; }
            set { ThrowIfDisposed(); _enabledActions = value; OnPropertyChanged(new PropertyChangedEventArgs("EnabledActions")); }
        }

        /// <summary>
        /// Valid here; derived managers check the entry.
        /// </summary>
        public virtual MoneyValidityEnum IsMoneyValid()
        {
            ThrowIfDisposed();
            return MoneyValidityEnum.AllIsValid;
        }

        /// <summary>
        /// Hidden here; derived managers decide.
        /// </summary>
        public virtual bool IsDocumentCountVisible()
        {
            ThrowIfDisposed();
            return false;
        }

        #endregion
    }
}

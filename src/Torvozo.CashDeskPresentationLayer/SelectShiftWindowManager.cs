/*
 * Keeps the state of a window for picking a shift by accounting date: the dates, the selected
 * shift, whether to go back after an action, and which controls and validation buttons are
 * available or enabled. Each property throws ObjectDisposedException once Disposed is set and
 * raises PropertyChanged on assignment. The first three raise it only on change; the control and
 * button properties raise it on every assignment. The shift operations are virtual and here return
 * null, false or nothing, leaving the real work to a derived class. The constructor sets the big
 * secondary window size.
 */
using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;

namespace Torvozo.CashDeskPresentationLayer
{
    public class SelectShiftWindowManager : SecondaryWindowManager, ISelectShiftWindowManager
    {
        #region Attributes

        private System.DateTime[] _accountingDates;
        private Shift _selectedShift;
        /// <summary>
        /// Starts true, unlike the other fields, so without an explicit assignment the manager
        /// reports going back after an action.
        /// </summary>
        private bool _goBackAfterAction = true;
        private Controls4SelectShiftEnum _availableControls;
        private Controls4SelectShiftEnum _enabledControls;
        private ValidationButtons4SelectShiftWindow _enabledActions;

        #endregion

        #region Constructors

        public SelectShiftWindowManager()
            : base()
        {
            this.Size = PresentationLayerHelper.cSecondaryWindowBigSize;
        }
        #endregion

        #region Properties

        public virtual System.DateTime[] AccountingDates
        {
            get
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                return _accountingDates;
            }
            set
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                // Compares the array reference, so a new array with the same dates still counts as
                // a change.
                if (_accountingDates != value)
                {
                    _accountingDates = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("AccountingDates"));
                }
            }
        }
        public virtual Shift SelectedShift
        {
            get
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                return _selectedShift;
            }
            set
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                // Uses Shift's != operator. Without an overload that is a reference test, so a
                // reloaded copy of the same shift counts as a new selection.
                if (_selectedShift != value)
                {
                    _selectedShift = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("SelectedShift"));
                }
            }
        }
        public virtual bool GoBackAfterAction
        {
            get
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                return _goBackAfterAction;
            }
            set
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                if (_goBackAfterAction != value)
                {
                    _goBackAfterAction = value;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("GoBackAfterAction"));
                }
            }
        }
        public virtual Controls4SelectShiftEnum AvailableControls
        {
            get
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                return _availableControls;
            }
            set
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                // There is no equality check here. Assigning the current value again still raises
                // AvailableControls, so listeners are notified each time.
                _availableControls = value;
                this.OnPropertyChanged(new PropertyChangedEventArgs("AvailableControls"));
            }
        }
        public virtual Controls4SelectShiftEnum EnabledControls
        {
            get
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                return _enabledControls;
            }
            set
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                _enabledControls = value;
                this.OnPropertyChanged(new PropertyChangedEventArgs("EnabledControls"));
            }
        }
        public virtual ValidationButtons4SelectShiftWindow EnabledValidationButtons
        {
            get
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                return _enabledActions;
            }
            set
            {
                if (this.Disposed)
                    throw new ObjectDisposedException(this.GetType().Name);
                // Also raised on every assignment, without comparing to the stored value.
                _enabledActions = value;
                this.OnPropertyChanged(new PropertyChangedEventArgs("EnabledActions"));
            }
        }
        #endregion

        #region Public Methodes

        /// <summary>
        /// Returns null here rather than an empty list, so callers of this base version must handle
        /// null for any date.
        /// </summary>
        public virtual BindingList<Shift> GetClosedShifts(DateTime AccountingDate)
        {
            if (this.Disposed)
                throw new ObjectDisposedException(this.GetType().Name);
            return null;
        }
        public virtual Shift CancelAdjustments()
        {
            if (this.Disposed)
                throw new ObjectDisposedException(this.GetType().Name);
            return null;
        }
        /// <summary>
        /// Returns false here without touching AccountingDates.
        /// </summary>
        public virtual bool UpdateAccountingDate()
        {
            if (this.Disposed)
                throw new ObjectDisposedException(this.GetType().Name);
            return false;
        }
        /// <summary>
        /// Returns null here, and no shift is created for the given date.
        /// </summary>
        public virtual Shift CreateEmptyClosedShift(DateTime AccountingDate)
        {
            if (this.Disposed)
                throw new ObjectDisposedException(this.GetType().Name);
            return null;
        }
        /// <summary>
        /// Does nothing beyond the disposed check in this base version.
        /// </summary>
        public virtual void UpdateSelectedShiftAction()
        {
            if (this.Disposed)
                throw new ObjectDisposedException(this.GetType().Name);
        }

        #endregion
    }
}

/*
 * Base manager for a payments window. It holds the remaining amount, current payment and money
 * back captions as CustomText objects, along with the selected payment and the enabled actions.
 * Every member first throws ObjectDisposedException once Disposed is set. The payment list and the
 * action pad come back null, the payment actions do nothing and FinishProcess returns true, and
 * all members are virtual so that a derived manager can replace them. SelectedPayment and
 * EnabledActions raise PropertyChanged only when their value changes.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using DevExpress.XtraGrid.Columns;
using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;
using TorvoZo.Windows.Forms.GridControls;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;

namespace Torvozo.CashDeskPresentationLayer {
	///<summary>Implements a class that manages a payments window.</summary>
	public class PaymentsWindowManager : SecondaryWindowManager, IPaymentsWindowManager {
		/// <summary>
		/// The caption objects are created once, each with its font and empty text. There are no
		/// setters, so the getters always return these same instances and only their content can
		/// change.
		/// </summary>
		private CustomText _remainingAmountValue = new CustomText(
			PresentationLayerHelper.cFont_Family14Bold, string.Empty, Control.DefaultForeColor);
		private CustomText _currentPaymentType = new CustomText(
			PresentationLayerHelper.cFont_Family16Bold, string.Empty, Control.DefaultForeColor);
		private CustomText _currentPaymentValue = new CustomText(
			PresentationLayerHelper.cFont_Family12Bold, string.Empty, Control.DefaultForeColor);
		private CustomText _currentPaymentValueCaptured = new CustomText(
			PresentationLayerHelper.cFont_Family10Normal, string.Empty, Control.DefaultForeColor);
		private CustomText _moneyBackAmount = new CustomText(
			PresentationLayerHelper.cFont_Family12Bold, string.Empty, Control.DefaultForeColor);
		/// <summary>
		/// Until it is changed, the enabled actions are ClickCancel alone.
		/// </summary>
		private EnabledActions4PaymentsWindowEnum _enabledActions = EnabledActions4PaymentsWindowEnum.ClickCancel;
		private Payment _selectedPayment;

		public virtual BindingList<Payment> Payments {
			get {
				if(Disposed) { throw new ObjectDisposedException(GetType().Name); }
				// Returns null, so a view must cope with a missing list unless a derived class
				// overrides this.
				return null;
			}
		}

		public virtual Payment SelectedPayment {
			get {
				if(Disposed) { throw new ObjectDisposedException(GetType().Name); }
				return _selectedPayment;
			}
			set {
				if(Disposed) { throw new ObjectDisposedException(GetType().Name); }
				// Raises PropertyChanged only when != reports a different value, so assigning the
				// same payment again stays silent.
				if(SelectedPayment != value) {
					_selectedPayment = value;
					OnPropertyChanged(new PropertyChangedEventArgs("SelectedPayment"));
				}
			}
		}

		public virtual CustomText RemainingAmountValue {
			get {
				if(Disposed) { throw new ObjectDisposedException(GetType().Name); }
				return _remainingAmountValue;
			}
		}

		public virtual CustomText CurrentPaymentType {
			get {
				if(Disposed) { throw new ObjectDisposedException(GetType().Name); }
				return _currentPaymentType;
			}
		}

		public virtual CustomText CurrentPaymentValue {
			get {
				if(Disposed) { throw new ObjectDisposedException(GetType().Name); }
				return _currentPaymentValue;
			}
		}

		public virtual CustomText CurrentPaymentValueCaptured {
			get {
				if(Disposed) { throw new ObjectDisposedException(GetType().Name); }
				return _currentPaymentValueCaptured;
			}
		}

		public virtual CustomText MoneyBackAmount {
			get {
				if(Disposed) { throw new ObjectDisposedException(GetType().Name); }
				return _moneyBackAmount;
			}
		}

		public virtual ActionPad PaymentsPad {
			get {
				if(Disposed) { throw new ObjectDisposedException(GetType().Name); }
				return null;
			}
		}

		public virtual EnabledActions4PaymentsWindowEnum EnabledActions {
			get {
				if(Disposed) { throw new ObjectDisposedException(GetType().Name); }
				return _enabledActions;
			}
			set {
				if(Disposed) { throw new ObjectDisposedException(GetType().Name); }
				if(EnabledActions != value) {
					_enabledActions = value;
					OnPropertyChanged(new PropertyChangedEventArgs("EnabledActions"));
				}
			}
		}

		#region Methods

		/// <summary>
		/// Like the other payment actions, this does nothing beyond the disposed check.
		/// </summary>
		public virtual void AddCurrentPayment() {
			if(Disposed) { throw new ObjectDisposedException(GetType().Name); }
		}

		public virtual void EditPayment(string paymentId) {
			if(Disposed) { throw new ObjectDisposedException(GetType().Name); }
		}

		public virtual void ShowPaymentDetails(string paymentId) {
			if(Disposed) { throw new ObjectDisposedException(GetType().Name); }
		}

		public virtual void DeletePayment(string paymentId) {
			if(Disposed) { throw new ObjectDisposedException(GetType().Name); }
		}

		/// <summary>
		/// Returns true without any checks, so finishing is always allowed unless a derived class
		/// overrides this.
		/// </summary>
		public virtual bool FinishProcess() {
			if(Disposed) { throw new ObjectDisposedException(GetType().Name); }
			return true;
		}
		#endregion
	}
}

/*
 * Wraps an OrderPaymentView so a property grid can edit one order payment, and forwards save,
 * delete, reload and copy requests to OrderServiceManager.MyInstance together with the stored
 * LoginView. Each property reads and writes the wrapped view, and each real change raises
 * PropertyChanged and then OnSaveRequired. Save and Delete first ask the service for the right to
 * act, sending a ShortView built from the view. They call the update or remove only when that
 * answer is null or true, and show every validation result through the owning window manager. The
 * static LastSavedObjectIdToSelect is shared by all instances and is set only by a save in which
 * both checks passed.
 */
using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Services;
namespace Torvozo.CRMApplication
{
	/// <summary>
	/// Client representation of the server class OrderPayment.
	/// Handles the communication with those classes (transforming server calls to client calls)
	/// and supports a PropertyGrid edit instance
	/// </summary>
    internal class OrderPayment : StorableObject, INotifyPropertyChanged
	{
        /// <summary>
        /// Static, so one value serves every OrderPayment: Save stores the Id of the most recent
        /// payment whose rights check and update both returned null or true.
        /// </summary>
        private static string _lastSavedObjectIdToSelect;
		private readonly LoginView _login;
		private readonly IWindowManager _windowManagerOwner;
        /// <summary>
        /// Every property reads and writes this view; the constructor and Retrieve replace null
        /// with an empty OrderPaymentView, so the getters never see null.
        /// </summary>
        private OrderPaymentView _orderPaymentView;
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

		/// <summary>
		/// A null orderPaymentView yields an empty view, while login and windowManagerOwner are
		/// stored as passed and later go to every service and message call.
		/// </summary>
		public OrderPayment(IWindowManager windowManagerOwner, LoginView login, OrderPaymentView orderPaymentView) 
		{
			_login = login;
			_windowManagerOwner = windowManagerOwner;
            _orderPaymentView = orderPaymentView ?? new OrderPaymentView();
        }
        
        public string Id
        {
            get { return _orderPaymentView.Id; }
        }

        public string B2CCustomerId
        {
            get { return _orderPaymentView.B2CCustomerId; }
            // Each setter compares with the current value, writes to the view only on a change and
            // raises PropertyChanged under its own name, so assigning the same value raises no
            // event and no save request.
            set
            {
                if (value != B2CCustomerId)
                {
                    _orderPaymentView.B2CCustomerId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("B2CCustomerId"));
                }
            }
        }

        public string B2BCustomerId
        {
            get { return _orderPaymentView.B2BCustomerId; }
            set
            {
                if (value != B2BCustomerId)
                {
                    _orderPaymentView.B2BCustomerId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("B2BCustomerId"));
                }
            }
        }

        public OrderStatusEnum Status
        {
            get { return _orderPaymentView.Status; }
            set
            {
                if (value != Status)
                {
                    _orderPaymentView.Status = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Status"));
                }
            }
        }

        public DateTime RegistrationDate
        {
            get { return _orderPaymentView.RegistrationDate; }
            set
            {
                // DateTime != compares ticks only, so a value that differs just in Kind counts as
                // unchanged and raises nothing.
                if (value != RegistrationDate)
                {
                    _orderPaymentView.RegistrationDate = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("RegistrationDate"));
                }
            }
        }

        public string InternalReference
        {
            get { return _orderPaymentView.InternalReference; }
            set
            {
                if (value != InternalReference)
                {
                    _orderPaymentView.InternalReference = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("InternalReference"));
                }
            }
        }

        public string ExternalReference
        {
            get { return _orderPaymentView.ExternalReference; }
            set
            {
                if (value != ExternalReference)
                {
                    _orderPaymentView.ExternalReference = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ExternalReference"));
                }
            }
        }

        public string Comment
        {
            get { return _orderPaymentView.Comment; }
            set
            {
                if (value != Comment)
                {
                    _orderPaymentView.Comment = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Comment"));
                }
            }
        }
        
        public DateTime EncashmentDate
        {
            get { return _orderPaymentView.EncashmentDate; }
            set
            {
                if (value != EncashmentDate)
                {
                    _orderPaymentView.EncashmentDate = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("EncashmentDate"));
                }
            }
        }

        public DateTime OrderPaymentDate
        {
            get { return _orderPaymentView.OrderPaymentDate; }
            set
            {
                if (value != OrderPaymentDate)
                {
                    _orderPaymentView.OrderPaymentDate = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("OrderPaymentDate"));
                }
            }
        }

        public DateTime ValidityEndDate
        {
            get { return _orderPaymentView.ValidityEndDate; }
            set
            {
                if (value != ValidityEndDate)
                {
                    _orderPaymentView.ValidityEndDate = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ValidityEndDate"));
                }
            }
        }

        public bool ValidityEndDateUnknown
        {
            get { return _orderPaymentView.ValidityEndDateUnknown; }
            set
            {
                if (value != ValidityEndDateUnknown)
                {
                    _orderPaymentView.ValidityEndDateUnknown = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ValidityEndDateUnknown"));
                }
            }
        }

        public string PaymentTypeId
        {
            get { return _orderPaymentView.PaymentTypeId; }
            set
            {
                if (value != PaymentTypeId)
                {
                    _orderPaymentView.PaymentTypeId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("PaymentTypeId"));
                }
            }
        }

        public string CurrencyId
        {
            get { return _orderPaymentView.CurrencyId; }
            set
            {
                if (value != CurrencyId)
                {
                    _orderPaymentView.CurrencyId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("CurrencyId"));
                }
            }
        }

        public decimal CurrencyAmount
        {
            get { return _orderPaymentView.CurrencyAmount; }
            set
            {
                // Decimal != compares numeric value, so replacing 1.0m with 1.00m counts as
                // unchanged and raises no event.
                if (value != CurrencyAmount)
                {
                    _orderPaymentView.CurrencyAmount = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("CurrencyAmount"));
                }
            }
        }

		public override object UniqueId
		{
			get { return Id; }
		}
        
        public override object Clone()
        {
            // A null result from DuplicateObject becomes an empty view; the copy shares this
            // instance's login and window manager, and the cast throws if the service returns
            // another type.
            var duplicateOrderPaymentView = (OrderPaymentView)Torvozo.CRMServices.OrderServiceManager.MyInstance.DuplicateObject(_login, _orderPaymentView)
                                            ?? new OrderPaymentView();
            return new OrderPayment(_windowManagerOwner, _login, duplicateOrderPaymentView);
        }

		public override void Save()
		{
            // Asks for Update rights with a ShortView whose ShortName is the InternalReference.
            var rightsValidationView = Torvozo.CRMServices.OrderServiceManager.MyInstance.GetObjectRight(_login, OrderPaymentViewToShortView(_orderPaymentView), ObjectFunctionEnum.Update);

            ValidationView updateValidationView = null;
            // A null rights answer counts as permission; a false Value skips the update and leaves
            // updateValidationView null.
            if (rightsValidationView == null || rightsValidationView.Value)
            {
                updateValidationView = Torvozo.CRMServices.OrderServiceManager.MyInstance.UpdateObject(_login, _orderPaymentView);
            }

            // Raises PropertyChanged for each public property found by reflection, whether or not
            // the update ran; each raise also calls OnSaveRequired.
            foreach (var propertyInfo in typeof(OrderPayment).GetProperties())
			{
				OnPropertyChanged(new PropertyChangedEventArgs(propertyInfo.Name));
			}
			// The rights message is shown before the update message, and both calls happen even
			// when the update was skipped.
			Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, rightsValidationView);
			Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, updateValidationView);
			// Example: rights null and update Value true records Id; rights Value false leaves
			// update null but still fails the first test, so nothing is recorded.
			if ((rightsValidationView == null || rightsValidationView.Value) && (updateValidationView == null || updateValidationView.Value))
			{
				LastSavedObjectIdToSelect = Id;
			}
		}

        public override void Delete()
        {
            // Unlike Save, the rights message is shown here before the remove is attempted.
            var rightsValidationView = Torvozo.CRMServices.OrderServiceManager.MyInstance.GetObjectRight(_login, OrderPaymentViewToShortView(_orderPaymentView), ObjectFunctionEnum.Delete);
            
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, rightsValidationView);
            ValidationView removeValidationView = null;
            if (rightsValidationView == null || rightsValidationView.Value)
            {
                removeValidationView = Torvozo.CRMServices.OrderServiceManager.MyInstance.RemoveObject(_login, _orderPaymentView);
            }
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, removeValidationView);
        }

        public override void Retrieve()
        {
            // Reloads by the current Id but raises no PropertyChanged, so bound editors are not
            // told of the new values by this method.
            _orderPaymentView = (OrderPaymentView)Torvozo.CRMServices.OrderServiceManager.MyInstance.GetFullView(_login, Id);
            if (_orderPaymentView == null)
            {
                // The empty replacement keeps getters working, but it drops the earlier Id.
                _orderPaymentView = new OrderPaymentView();
            }
        }

        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// OnSaveRequired is called even when PropertyChanged has no subscribers.
        /// </summary>
        protected void OnPropertyChanged(System.ComponentModel.PropertyChangedEventArgs e)
        {
			if (PropertyChanged != null)
			{
				PropertyChanged(this, e);
			}
            OnSaveRequired(EventArgs.Empty);
		}

        public override string ToString()
        {
            return _orderPaymentView.StringRepresentation;
        }

        #region methods to transform class instances

        /// <summary>
        /// Copies every wrapped field into a new view and takes StringRepresentation from ToString,
        /// that is the wrapped view's own StringRepresentation; null input returns null.
        /// </summary>
        internal static OrderPaymentView OrderPaymentToOrderPaymentView(OrderPayment orderPayment)
        {
            if (orderPayment == null)
            {
                return null;
            }
            return new OrderPaymentView
            {
                B2BCustomerId = orderPayment.B2BCustomerId,
                B2CCustomerId = orderPayment.B2CCustomerId,
                Comment = orderPayment.Comment,
                CurrencyAmount = orderPayment.CurrencyAmount,
                CurrencyId = orderPayment.CurrencyId,
                EncashmentDate = orderPayment.EncashmentDate,
                ExternalReference = orderPayment.ExternalReference,
                Id = orderPayment.Id,
                InternalReference = orderPayment.InternalReference,
                OrderPaymentDate = orderPayment.OrderPaymentDate,
                PaymentTypeId = orderPayment.PaymentTypeId,
                RegistrationDate = orderPayment.RegistrationDate,
                Status = orderPayment.Status,
                StringRepresentation = orderPayment.ToString(),
                ValidityEndDate = orderPayment.ValidityEndDate,
                ValidityEndDateUnknown = orderPayment.ValidityEndDateUnknown,
            };
        }

        /// <summary>
        /// Id and InternalReference feed the rights checks in Save and Delete; StringRepresentation
        /// uses the view's ToString() rather than its StringRepresentation property.
        /// </summary>
        internal static ShortView OrderPaymentViewToShortView(OrderPaymentView orderPayment)
        {
            if (orderPayment == null)
            {
                return null;
            }
            return new ShortView
            {
                Id = orderPayment.Id,
                ShortName = orderPayment.InternalReference,
                StringRepresentation = orderPayment.ToString()
            };
        }

        /// <summary>
        /// Same shape as the view variant, but ToString here returns the wrapped view's
        /// StringRepresentation.
        /// </summary>
        internal static ShortView OrderPaymentToShortView(OrderPayment orderPayment)
        {
            if (orderPayment == null)
            {
                return null;
            }
            return new ShortView
            {
                Id = orderPayment.Id,
                ShortName = orderPayment.InternalReference,
                StringRepresentation = orderPayment.ToString()
            };
        }

        #endregion
    }
}

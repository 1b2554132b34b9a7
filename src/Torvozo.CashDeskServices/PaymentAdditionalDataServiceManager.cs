/*
 * Provides one shared IPaymentAdditionalDataService that passes payment-attribute calls on for the
 * services in RegisteredServices. Each method gives ServicesHelper the list, its own MethodInfo
 * and an argument array in parameter order, then casts the result back to its declared return
 * type. Only GetPaymentAttributeTypes uses CallMethodWithUnion; every other method uses
 * CallMethod.
 */
using System.Reflection;
using System.Collections.Generic;
using Torvozo.Helpers;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
	public sealed class PaymentAdditionalDataServiceManager : IPaymentAdditionalDataService
	{
		/// <summary>
		/// Created on the first read of MyInstance; the private constructor makes this the only
		/// instance the class hands out.
		/// </summary>
		private static PaymentAdditionalDataServiceManager _myInstance;
		/// <summary>
		/// Created empty on the first read of RegisteredServices; services are registered by adding
		/// them to that list.
		/// </summary>
		private List<IPaymentAdditionalDataService> _registeredServices;

		private PaymentAdditionalDataServiceManager()
		{
		}

		public static PaymentAdditionalDataServiceManager MyInstance
		{
			get
			{
				if (_myInstance == null)
					_myInstance = new PaymentAdditionalDataServiceManager();
				return _myInstance;
			}
		}

		public List<IPaymentAdditionalDataService> RegisteredServices
		{
			get
			{
				if (_registeredServices == null)
					_registeredServices = new List<IPaymentAdditionalDataService>();
				return _registeredServices;
			}
		}

		/// <summary>
		/// This is the only method here that uses CallMethodWithUnion; it packs the four context
		/// arguments as login, shift, transaction and payment operation.
		/// </summary>
		public AttributeTypeView[] GetPaymentAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation)
		{
			return (AttributeTypeView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, shift, transaction, paymentOperation });
		}

		/// <summary>
		/// The lookup by id needs only the login and the type id, not the shift or transaction
		/// context.
		/// </summary>
		public AttributeTypeView GetPaymentAttributeType(LoginView login, string attributeTypeId)
		{
			return (AttributeTypeView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, attributeTypeId });
		}

		/// <summary>
		/// Validate, add and remove share one argument shape: the payment context followed by the
		/// attribute.
		/// </summary>
		public ValidationView ValidatePaymentAttribute(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation, AttributeView attribute)
		{
			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, shift, transaction, paymentOperation, attribute });
		}

		public ValidationView AddPaymentAttribute(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation, AttributeView attribute)
		{
			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, shift, transaction, paymentOperation, attribute });
		}

		public ValidationView RemovePaymentAttribute(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation, AttributeView attribute)
		{
			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, shift, transaction, paymentOperation, attribute });
		}

		public AttributeView[] GetPaymentAttributes(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation)
		{
			return (AttributeView[])ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, shift, transaction, paymentOperation });
		}

		/// <summary>
		/// Casts the helper's result to NumericAttributeTypeView, so a result of any other type
		/// makes the cast throw InvalidCastException.
		/// </summary>
		public NumericAttributeTypeView GetPaymentAmountVariationType(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation)
		{
			return (NumericAttributeTypeView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, shift, transaction, paymentOperation });
		}

		public ValidationView SetPaymentAmountVariation(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation, AttributeView amountVariation)
		{
			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, shift, transaction, paymentOperation, amountVariation });
		}
	}
}

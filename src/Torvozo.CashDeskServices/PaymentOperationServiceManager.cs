/*
 * Provides one shared IPaymentOperationService that passes payment-type, payment-operation and
 * report calls on for the services in RegisteredServices. Each method gives ServicesHelper the
 * list, its own MethodInfo and an argument array in parameter order, then casts the returned
 * object to its declared type. GetPaymentTypes and GetMandatoryPaymentOperations use
 * CallMethodWithUnion; every other method uses CallMethod. The report methods return Crystal
 * Reports ReportDocument objects.
 */
using System.Reflection;
using System.Collections.Generic;
using Torvozo.Helpers;
using CrystalDecisions.CrystalReports.Engine;
using TorvoZo.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
	public sealed class PaymentOperationServiceManager : IPaymentOperationService
	{
		/// <summary>
		/// Set on the first read of MyInstance; the private constructor leaves MyInstance as the
		/// only source of a manager.
		/// </summary>
		private static PaymentOperationServiceManager _myInstance;
		/// <summary>
		/// Stays null until RegisteredServices first creates it; registering a service means adding
		/// it to that list.
		/// </summary>
		private List<IPaymentOperationService> _registeredServices;

		private PaymentOperationServiceManager()
		{
		}

		public static PaymentOperationServiceManager MyInstance
		{
			get
			{
				if (_myInstance == null)
					_myInstance = new PaymentOperationServiceManager();
				return _myInstance;
			}
		}

		public List<IPaymentOperationService> RegisteredServices
		{
			get
			{
				if (_registeredServices == null)
					_registeredServices = new List<IPaymentOperationService>();
				return _registeredServices;
			}
		}

		public RefundPreferenceView GetRefundPreference(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation)
		{
			return (RefundPreferenceView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, shift, transaction, paymentOperation });
		}

		/// <summary>
		/// Lists of payment types go through CallMethodWithUnion, unlike the lookups of a single
		/// payment type that follow.
		/// </summary>
		public PaymentTypeView[] GetPaymentTypes(LoginView login, ShiftView shift, TransactionView transaction)
		{
			return (PaymentTypeView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, shift, transaction });
		}

		/// <summary>
		/// The cash, preferred and credit card lookups share one shape: the login, shift and
		/// transaction context plus the additionnalReferenceId string, packed in that order.
		/// </summary>
		public PaymentTypeView GetPaymentTypeForCash(LoginView login, ShiftView shift, TransactionView transaction, string additionnalReferenceId)
		{
			return (PaymentTypeView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, shift, transaction, additionnalReferenceId });
		}

		public PaymentTypeView GetPreferredPaymentType(LoginView login, ShiftView shift, TransactionView transaction, string additionnalReferenceId)
		{
			return (PaymentTypeView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, shift, transaction, additionnalReferenceId });
		}

		public PaymentTypeView GetPaymentTypeForCreditCard(LoginView login, ShiftView shift, TransactionView transaction, string additionnalReferenceId)
		{
			return (PaymentTypeView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, shift, transaction, additionnalReferenceId });
		}

		public PaymentTypeView GetPaymentType(LoginView login, string paymentTypeId)
		{
			return (PaymentTypeView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, paymentTypeId });
		}

		public ValidationView ValidatePaymentType(LoginView login, ShiftView shift, TransactionView transaction, PaymentTypeView paymentType)
		{
			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, shift, transaction, paymentType });
		}

		/// <summary>
		/// Mandatory payment operations also use CallMethodWithUnion and pass the same three-part
		/// context as GetPaymentTypes.
		/// </summary>
		public PaymentOperationView[] GetMandatoryPaymentOperations(LoginView login, ShiftView shift, TransactionView transaction)
		{
			return (PaymentOperationView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, shift, transaction });
		}

		public ReportDocument GetPaymentReport(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation)
		{
			return (ReportDocument)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, shift, transaction, paymentOperation });
		}

		/// <summary>
		/// The HyperLinkClickEventArgs is passed on as an argument together with the login and
		/// shift; no transaction is involved.
		/// </summary>
		public ReportDocument GetLinkedReportDocument(LoginView login, ShiftView shift, HyperLinkClickEventArgs e)
		{
			return (ReportDocument)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, shift, e });
		}

		/// <summary>
		/// Takes only the operation id, so no login or shift context goes into the argument array.
		/// </summary>
		public PaymentOperationView GetPaymentOperation(string paymentOperationId)
		{
			return (PaymentOperationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { paymentOperationId });
		}

		/// <summary>
		/// The decimal is boxed into the object array along with the rest of the payment context
		/// before the call.
		/// </summary>
		public ValidationView ApplyPaymentOperationRoundingRules(LoginView login, ShiftView shift, TransactionView transaction, PaymentOperationView paymentOperation, decimal remainingAmountInMainCurrency)
		{
			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, shift, transaction, paymentOperation, remainingAmountInMainCurrency });
		}
	}
}

/*
 * Acts as the single entry point for IShiftService calls, handing each one with
 * RegisteredServices, inherited from ObjectPadServiceManager, to ServicesHelper. Every method
 * packs its arguments into an object array in parameter order and passes it, together with its own
 * MethodBase, to one of three helpers. GetAccountingDates, GetClosedShifts, GetShiftFilters,
 * GetShiftFilterAttributeTypes, ValidateCancelTransaction and CancelTransaction use
 * CallMethodWithUnion. SetShiftAccountingDate and CloseShift use CallMethodWithIntersection, and
 * the rest use CallMethod. The untyped result is cast back to the declared return type. The single
 * instance is created on the first read of MyInstance.
 */
using System;
using System.Data;
using System.Reflection;

using Torvozo.Services;
using Torvozo.Helpers;

namespace Torvozo.CashDeskServices
{
	/// <summary>
	/// Sealed, with a private constructor, so the only instance comes from MyInstance. It can stand
	/// wherever an IShiftService is expected, yet holds no shift logic itself.
	/// </summary>
	public sealed class ShiftServiceManager : ObjectPadServiceManager, IShiftService
	{
		#region Construction and Destruction

		/// <summary>
		/// Stays null until MyInstance is first read. Nothing in this class resets it, so the same
		/// instance is returned from then on.
		/// </summary>
		private static ShiftServiceManager _myInstance = null;

		private ShiftServiceManager()
		{ }

		/// <summary>
		/// Creates the instance lazily on a plain null check. DebuggerStepThrough makes the
		/// debugger step over this getter.
		/// </summary>
		public static ShiftServiceManager MyInstance
		{
			[System.Diagnostics.DebuggerStepThrough()]
			get
			{
				if (_myInstance == null)
					_myInstance = new ShiftServiceManager();

				return _myInstance;
			}
		}

		#endregion
		#region IShiftService Members

		public ValidationView GetShiftRight(LoginView login, ShiftView shift, ShiftFunctionEnum function)
		{
			// The array lists arguments in this method's parameter order, and this method's
			// MethodBase travels with it. Every method here keeps that rule, so a new parameter
			// must go in at the matching slot.
			Object[] functionParams = new Object[] { login, shift, function };

			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public ShiftPreferenceView GetShiftPreference(LoginView login, ShiftView shift)
		{
			Object[] functionParams = new Object[] { login, shift };

			return (ShiftPreferenceView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public decimal GetShiftTurnoverInMainCurrency(LoginView login, ShiftView shift)
		{
			Object[] functionParams = new Object[] { login, shift };

			// The helper returns a boxed object, and unboxing null to decimal would throw. Null
			// therefore becomes Decimal.MinValue, the same value ShiftService returns by default.
			object result = ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
			if (result == null)
				return Decimal.MinValue;
			else
				return (decimal)result;
		}

		public ShiftView GetShift(LoginView login, String shiftId)
		{
			Object[] functionParams = new Object[] { login, shiftId };

			return (ShiftView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public ValidationView VerifyShiftSignature(LoginView login, ShiftView shift)
		{
			Object[] functionParams = new Object[] { login, shift };

			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public ValidationView ValidateCurrentShift(LoginView login)
		{
			Object[] functionParams = new Object[] { login };

			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public ShiftView GetCurrentShift(LoginView login)
		{
			Object[] functionParams = new Object[] { login };

			return (ShiftView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public ShiftView CreateShift(LoginView login)
		{
			Object[] functionParams = new Object[] { login };

			return (ShiftView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public ValidationView RemoveAdjustments(LoginView login, ShiftView shift)
		{
			Object[] functionParams = new Object[] { login, shift };

			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public ValidationView OpenShift(LoginView login, ShiftView shift)
		{
			Object[] functionParams = new Object[] { login, shift };

			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public DateTime[] GetAccountingDates(LoginView login)
		{
			Object[] functionParams = new Object[] { login };

			return (DateTime[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public ShiftView[] GetClosedShifts(LoginView login, DateTime accountingDate)
		{
			Object[] functionParams = new Object[] { login, accountingDate };

			return (ShiftView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public DateAttributeTypeView GetAccountingDateFilter(LoginView login, ShiftView shift)
		{
			Object[] functionParams = new Object[] { login, shift };

			return (DateAttributeTypeView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public ValidationView SetShiftAccountingDate(LoginView login, ShiftView shift, DateTime accountingDate)
		{
			Object[] functionParams = new Object[] { login, shift, accountingDate };

			return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		/// <summary>
		/// The default false for skipTransmission applies only to calls made through a
		/// ShiftServiceManager reference, since C# binds optional values by the static type. The
		/// flag reaches the helper as a boxed Boolean in the third slot.
		/// </summary>
		public ValidationView CloseShift(LoginView login, ShiftView shift, Boolean skipTransmission = false)
		{
			Object[] functionParams = new Object[] { login, shift, skipTransmission };

			return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public ValidationView ValidateCloseShift(LoginView login, ShiftView shift)
		{
			Object[] functionParams = new Object[] { login, shift };

			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public FilterView[] GetShiftFilters(LoginView login, ShiftView shift)
		{
			Object[] functionParams = new Object[] { login, shift };

			return (FilterView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public FilterView GetShiftFilter(LoginView login, string filterId)
		{
			Object[] functionParams = new Object[] { login, filterId };

			return (FilterView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public AttributeTypeView[] GetShiftFilterAttributeTypes(LoginView login, ShiftView shift, FilterView filter)
		{
			Object[] functionParams = new Object[] { login, shift, filter };

			return (AttributeTypeView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public AttributeTypeView[] SetShiftFilterAttribute(LoginView login, ShiftView shift, FilterView filter, AttributeView attribute)
		{
			Object[] functionParams = new Object[] { login, shift, filter, attribute };

			// This array result goes through plain CallMethod, unlike the other array-returning
			// methods here, which use CallMethodWithUnion.
			return (AttributeTypeView[])ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public Int32 GetFinishedTransactionCount(LoginView login, ShiftView shift)
		{
			Object[] functionParams = new Object[] { login, shift };

			// Unboxing null to Int32 would throw, so null becomes 0 here rather than the
			// Int32.MinValue that ShiftService returns by default.
			object result = ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
			if (result == null)
				return 0;
			else
				return (Int32)result;
		}

		public ValidationView ValidateCancelTransaction(LoginView login, ShiftView shift, TransactionView transaction, TransactionView transactionToCancel)
		{
			Object[] functionParams = new Object[] { login, shift, transaction, transactionToCancel };

			// This is the only ValidationView call sent through CallMethodWithUnion. The result is
			// cast like the others, so it must be a ValidationView or null, or the cast throws.
			return (ValidationView)ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public ProductOperationView[] CancelTransaction(LoginView login, ShiftView shift, TransactionView transaction, TransactionView transactionToCancel, TransactionCancellationModeEnum mode)
		{
			Object[] functionParams = new Object[] { login, shift, transaction, transactionToCancel, mode };

			return (ProductOperationView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		public Int32 GetShiftHistory(LoginView login, ShiftView shift, FilterView filter, AttributeView[] attributes, DataTable objectTable)
		{
			// objectTable goes into the array as the same reference, so any rows a service adds
			// reach the caller's table. The Int32 result follows the same null-to-0 rule as
			// GetFinishedTransactionCount.
			Object[] functionParams = new Object[] { login, shift, filter, attributes, objectTable };

			object result = ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
			if (result == null)
				return 0;
			else
				return (Int32)result;
		}

		public DataTable GetShiftItems(LoginView login, ShiftView shift, TransactionView transaction)
		{
			Object[] functionParams = new Object[] { login, shift, transaction };

			return (DataTable)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), functionParams);
		}

		#endregion
	}
}

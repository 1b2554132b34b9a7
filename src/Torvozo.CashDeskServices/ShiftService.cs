/*
 * Supplies the default behaviour for every IShiftService operation. When
 * TraceHelper.UseMethodCallTracking is on, each virtual method hands its own MethodBase to
 * ServicesHelper.TraceMethodNotImplemented. It then returns a fixed result without reading its
 * arguments: null for reference results, Decimal.MinValue for the turnover and Int32.MinValue for
 * the two Int32 results. A subclass overrides the operations it serves, and anything it leaves
 * alone falls through to this trace-and-default path. ShiftServiceManager exposes the same
 * interface and hands calls with its registered services to ServicesHelper, turning a null
 * value-type result into Decimal.MinValue or 0.
 */
using System;
using System.Data;
using System.Reflection;

using Torvozo.Services;
using Torvozo.Helpers;

namespace Torvozo.CashDeskServices
{
	/// <summary>
	/// Derives from ObjectPadService, so a subclass is an ObjectPadService as well as an
	/// IShiftService. No state is kept here, and every member is a virtual override point.
	/// </summary>
	public class ShiftService : ObjectPadService, IShiftService
	{
		#region IShiftService Members

		/// <summary>
		/// The tracking check comes first, so the trace call and its MethodBase lookup happen only
		/// when tracking is on. The null result is returned either way.
		/// </summary>
		public virtual ValidationView GetShiftRight(LoginView login, ShiftView shift, ShiftFunctionEnum function)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		public virtual ShiftPreferenceView GetShiftPreference(LoginView login, ShiftView shift)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		/// <summary>
		/// The default is Decimal.MinValue rather than zero, so a real turnover of 0 can still be
		/// told apart from this default. ShiftServiceManager uses the same value when its forwarded
		/// call yields null.
		/// </summary>
		public virtual decimal GetShiftTurnoverInMainCurrency(LoginView login, ShiftView shift)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return Decimal.MinValue;
		}

		public virtual ShiftView GetShift(LoginView login, string shiftId)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		public virtual ValidationView VerifyShiftSignature(LoginView login, ShiftView shift)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		public virtual ValidationView ValidateCurrentShift(LoginView login)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		public virtual ShiftView GetCurrentShift(LoginView login)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		public virtual ShiftView CreateShift(LoginView login)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		public virtual ValidationView RemoveAdjustments(LoginView login, ShiftView shift)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		public virtual ValidationView OpenShift(LoginView login, ShiftView shift)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		public virtual DateTime[] GetAccountingDates(LoginView login)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		public virtual ShiftView[] GetClosedShifts(LoginView login, DateTime accountingDate)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		public virtual DateAttributeTypeView GetAccountingDateFilter(LoginView login, ShiftView shift)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		public virtual ValidationView SetShiftAccountingDate(LoginView login, ShiftView shift, DateTime accountingDate)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		/// <summary>
		/// skipTransmission is accepted but, like every argument in this default, has no effect on
		/// the result.
		/// </summary>
		public virtual ValidationView CloseShift(LoginView login, ShiftView shift, Boolean skipTransmission)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		public virtual ValidationView ValidateCloseShift(LoginView login, ShiftView shift)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		public virtual FilterView[] GetShiftFilters(LoginView login, ShiftView shift)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		public virtual FilterView GetShiftFilter(LoginView login, string filterId)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		public virtual AttributeTypeView[] GetShiftFilterAttributeTypes(LoginView login, ShiftView shift, FilterView filter)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		public virtual AttributeTypeView[] SetShiftFilterAttribute(LoginView login, ShiftView shift, FilterView filter, AttributeView attribute)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		/// <summary>
		/// Int32.MinValue is a negative value that no real count can take. A caller going through
		/// ShiftServiceManager gets 0 instead when the forwarded call yields null.
		/// </summary>
		public virtual Int32 GetFinishedTransactionCount(LoginView login, ShiftView shift)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return Int32.MinValue;
		}

		public virtual ValidationView ValidateCancelTransaction(LoginView login, ShiftView shift, TransactionView transaction, TransactionView transactionToCancel)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		public virtual ProductOperationView[] CancelTransaction(LoginView login, ShiftView shift, TransactionView transaction, TransactionView transactionToCancel, TransactionCancellationModeEnum mode)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		/// <summary>
		/// objectTable is left untouched here, and the Int32.MinValue result cannot be read as a
		/// row count.
		/// </summary>
		public virtual Int32 GetShiftHistory(LoginView login, ShiftView shift, FilterView filter, AttributeView[] attributes, DataTable objectTable)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return Int32.MinValue;
		}

		/// <summary>
		/// The default gives null, not an empty DataTable, so a caller must check for null before
		/// reading rows.
		/// </summary>
		public virtual DataTable GetShiftItems(LoginView login, ShiftView shift, TransactionView transaction)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		#endregion
	}
}

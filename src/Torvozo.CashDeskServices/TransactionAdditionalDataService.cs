/*
 * Default ITransactionAdditionalDataService for reading, validating, adding and removing
 * transaction attributes. When TraceHelper.UseMethodCallTracking is set, each virtual method
 * traces itself through ServicesHelper.TraceMethodNotImplemented. It then returns null without
 * reading its arguments. Unlike ShiftService it has no base class, and
 * TransactionAdditionalDataServiceManager keeps its own list of such services.
 */
using System.Reflection;

using Torvozo.Services;
using Torvozo.Helpers;

namespace Torvozo.CashDeskServices
{
	public class TransactionAdditionalDataService : ITransactionAdditionalDataService
	{
		#region ITransactionAdditionalDataService Members

		public virtual AttributeTypeView[] GetTransactionAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		public virtual AttributeTypeView GetTransactionAttributeType(LoginView login, string attributeTypeId)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		public virtual ValidationView ValidateTransactionAttribute(LoginView login, ShiftView shift, TransactionView transaction, AttributeView attribute)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		/// <summary>
		/// Returns null rather than a ValidationView, as do the validate and remove methods, so a
		/// caller must check for null before reading the result.
		/// </summary>
		public virtual ValidationView AddTransactionAttribute(LoginView login, ShiftView shift, TransactionView transaction, AttributeView attribute)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		public virtual ValidationView RemoveTransactionAttribute(LoginView login, ShiftView shift, TransactionView transaction, AttributeView attribute)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		public virtual AttributeView[] GetTransactionAttributes(LoginView login, ShiftView shift, TransactionView transaction)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());

			return null;
		}

		#endregion
	}
}

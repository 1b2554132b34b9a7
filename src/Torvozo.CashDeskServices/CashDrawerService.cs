using System.Reflection;

using Torvozo.Helpers;
using Torvozo.Services;



namespace Torvozo.CashDeskServices
{
	/// <summary>
	/// This class provides an empty implementation of the services provided by <see cref="ICashDrawerService"/>.
	/// It may be used as an optional base class when implementing a <see cref="ICashDrawerService"/>.
	/// </summary>
	public class CashDrawerService : ICashDrawerService
	{
		#region ICashDrawerService Members

		/// <summary>
		/// Returns null, meaning no answer, and traces the call only while method call tracking is
		/// on. A subclass overrides only the functions it supports.
		/// </summary>
		public virtual ValidationView GetCashDrawerRight(LoginView login, ShiftView shift, TransactionView transaction, CashDrawerFunctionEnum function)
		{
		  if (TraceHelper.UseMethodCallTracking)
		  {
        ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
      }
		  return null;
		}

		/// <summary>
		/// Returns the same null result, with the same tracing rule.
		/// </summary>
		public virtual ValidationView OpenCashDrawer(LoginView login, ShiftView shift, TransactionView transaction)
		{
			if (TraceHelper.UseMethodCallTracking)
			{
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			}
			return null;
		}

		#endregion
	}
}

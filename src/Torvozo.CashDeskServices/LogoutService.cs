/*
 * Supplies the default ILogoutService: when call tracking is on, ValidateLogout traces itself
 * through ServicesHelper, and it always returns null; it is virtual so a subclass can override it.
 */
using System.Reflection;
using Torvozo.Helpers;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
	public class LogoutService : ILogoutService
	{
		public virtual ValidationView ValidateLogout(LoginView login, ShiftView shift, TransactionView transaction)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}
	}
}

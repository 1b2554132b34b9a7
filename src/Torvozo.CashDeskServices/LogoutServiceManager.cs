/*
 * Provides one shared ILogoutService that sends ValidateLogout through
 * ServicesHelper.CallMethodWithIntersection, passing RegisteredServices, its own MethodInfo and
 * the login, shift and transaction in parameter order.
 */
using System.Reflection;
using System.Collections.Generic;
using Torvozo.Helpers;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
	public sealed class LogoutServiceManager : ILogoutService
	{
		/// <summary>
		/// Created on the first read of MyInstance; the private constructor leaves that property as
		/// the only way to get a manager.
		/// </summary>
		private static LogoutServiceManager _myInstance;
		private List<ILogoutService> _registeredServices;

		private LogoutServiceManager()
		{
		}

		public static LogoutServiceManager MyInstance
		{
			get
			{
				if (_myInstance == null)
					_myInstance = new LogoutServiceManager();
				return _myInstance;
			}
		}

		public List<ILogoutService> RegisteredServices
		{
			get
			{
				if (_registeredServices == null)
					_registeredServices = new List<ILogoutService>();
				return _registeredServices;
			}
		}

		public ValidationView ValidateLogout(LoginView login, ShiftView shift, TransactionView transaction)
		{
			return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, shift, transaction });
		}
	}
}

/*
 * Single shared entry point for cash drawer requests. MyInstance creates the manager on first
 * access, and RegisteredServices holds the ICashDrawerService implementations to call. Each method
 * packs its arguments into an array in parameter order and passes them, with its own MethodBase,
 * to ServicesHelper.CallMethod, returning the result cast to ValidationView.
 */
using System.Collections.Generic;
using System.Reflection;

using Torvozo.Services;



namespace Torvozo.CashDeskServices
{
	public sealed class CashDrawerServiceManager
	{
		#region Singleton design pattern, must be top-most within class for C# field initializer compatibility!!
		private static CashDrawerServiceManager _myInstance = null;
		public static CashDrawerServiceManager MyInstance
		{
			get
			{
				if (_myInstance == null)
				{
					_myInstance = new CashDrawerServiceManager();
				}
				return _myInstance;
			}
		}
		private CashDrawerServiceManager()
		{
		}
		#endregion



		#region properties
    /// <summary>
    /// Stays null until RegisteredServices is first read; the getter then creates an empty list,
    /// and callers add or remove services through that list.
    /// </summary>
    private  List<ICashDrawerService> _registeredServices;
    public  List<ICashDrawerService> RegisteredServices
    {
		  get { 
        if (_registeredServices == null)
        {
          _registeredServices = new List<ICashDrawerService>();
        }
        return _registeredServices; 
      }
    }
		#endregion



		#region ICashDrawerService Members

		public ValidationView GetCashDrawerRight(LoginView login, ShiftView shift, TransactionView transaction, CashDrawerFunctionEnum function)
		{
			object[] parameter = { login, shift, transaction, function };
			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
		}

		public ValidationView OpenCashDrawer(LoginView login, ShiftView shift, TransactionView transaction)
		{
			object[] parameter = { login, shift, transaction };
			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
		}

		#endregion

	}
}

/*
 * Singleton implementing IMoneyService by forwarding to every IMoneyService in RegisteredServices.
 * Queries for rights, levels and movements go through ServicesHelper.CallMethodWithUnion, while
 * adding a level or a movement goes through CallMethod. Each call passes its arguments as an
 * object array in parameter order, together with its own MethodBase. GetLastMoneyLevel also sorts
 * the returned levels itself, and both the instance and the list are created on first access.
 */
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

using Torvozo.Services;



namespace Torvozo.CashDeskServices
{
	public sealed class MoneyServiceManager : IMoneyService
	{
		#region Singleton design pattern, must be top-most within class for C# field initializer compatibility!!
		private static MoneyServiceManager _myInstance = null;
		public static MoneyServiceManager MyInstance
		{
			get
			{
				if (_myInstance == null)
				{
					_myInstance = new MoneyServiceManager();
				}
				return _myInstance;
			}
		}
		private MoneyServiceManager()
		{
		}
		#endregion



		#region properties
    /// <summary>
    /// Null until RegisteredServices is first read, which then creates an empty list for callers to
    /// fill.
    /// </summary>
    private  List<IMoneyService> _registeredServices;
    public  List<IMoneyService> RegisteredServices
    {
		  get { 
        if (_registeredServices == null)
        {
          _registeredServices = new List<IMoneyService>();
        }
        return _registeredServices; 
      }
    }
		#endregion

		#region IMoneyService Members

		public ValidationView GetMoneyRight(LoginView login, ShiftView shift, TransactionView transaction, MoneyFunctionEnum function)
		{
			object[] parameter = { login, shift, transaction, function };
			return (ValidationView)ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
		}

		public MoneyLevelView[] GetMoneyLevels(LoginView login, ShiftView shift, TransactionView transaction, MoneyLevelSourceEnum source)
		{
			object[] parameter = { login, shift, transaction, source };
			return (MoneyLevelView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
		}
	  public  MoneyLevelView GetLastMoneyLevel(LoginView login, ShiftView shift, TransactionView transaction, MoneyLevelSourceEnum source)
	  {
      object[] parameter = { login, shift, transaction, source };
      // The union helper answers with the levels of all services, as for GetMoneyLevels; the
      // most recent of them is the last level.
      MoneyLevelView[] levels = (MoneyLevelView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
      // Sorts by Date ascending and takes the last element, giving the latest level. OrderBy is
      // stable, so among equal dates the one furthest along the array wins. With levels dated day
      // 3, day 1 and day 2, the day-3 level is returned; an empty array gives null.
      return (levels == null) ? null : levels.OrderBy(level => level.Date).LastOrDefault();
    }
		public ValidationView AddMoneyLevel(LoginView login, MoneyLevelView moneyLevel)
		{
			object[] parameter = { login, moneyLevel };
			// Adding uses CallMethod, not the union helper used by the queries above.
			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
		}

		public MoneyMovementView[] GetMoneyMovements(LoginView login, ShiftView shift)
		{
			object[] parameter = { login, shift };
			return (MoneyMovementView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
		}

		public ValidationView AddMoneyMovement(LoginView login, ShiftView shift, MoneyMovementView moneyMovement)
		{
			object[] parameter = { login, shift, moneyMovement };
			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
		}

		#endregion

	}
}

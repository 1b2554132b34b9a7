/*
 * Empty base implementation of IMoneyService. Each virtual method traces itself as not implemented
 * when TraceHelper.UseMethodCallTracking is set, then returns null. Overriding classes supply the
 * real rights, levels and movements.
 */
using System.Reflection;

using Torvozo.Services;
using Torvozo.Helpers;



namespace Torvozo.CashDeskServices
{
	/// <summary>
	/// This class provides an empty implementation of the services provided by <see cref="IMoneyService"/>.
	/// It may be used as an optional base class when implementing a <see cref="IMoneyService"/>.
	/// </summary>
	public class MoneyService : IMoneyService
	{
		#region IMoneyService Members

		/// <summary>
		/// The function to check arrives as a MoneyFunctionEnum and is ignored here.
		/// </summary>
		public virtual ValidationView GetMoneyRight(LoginView login, ShiftView shift, TransactionView transaction, MoneyFunctionEnum function)
		{
			if (TraceHelper.UseMethodCallTracking)
			{
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			}
			return null;
		}

		/// <summary>
		/// Returns null, not an empty array, when this base is not overridden.
		/// </summary>
		public virtual MoneyLevelView[] GetMoneyLevels(LoginView login, ShiftView shift, TransactionView transaction, MoneyLevelSourceEnum source)
		{
			if (TraceHelper.UseMethodCallTracking)
			{
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			}
			return null;
		}
	  /// <summary>
	  /// A subclass returns a single level here, while GetMoneyLevels returns all of them.
	  /// </summary>
	  public virtual MoneyLevelView GetLastMoneyLevel(LoginView login, ShiftView shift, TransactionView transaction, MoneyLevelSourceEnum source)
		{
      if (TraceHelper.UseMethodCallTracking)
      {
        ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
      }
			return null;
		}
		public virtual ValidationView AddMoneyLevel(LoginView login, MoneyLevelView moneyLevel)
		{
			if (TraceHelper.UseMethodCallTracking)
			{
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			}
			return null;
		}

		/// <summary>
		/// Takes only login and shift, unlike the level queries, which also take a transaction.
		/// </summary>
		public virtual MoneyMovementView[] GetMoneyMovements(LoginView login, ShiftView shift)
		{
			if (TraceHelper.UseMethodCallTracking)
			{
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			}
			return null;
		}
		public virtual ValidationView AddMoneyMovement(LoginView login, ShiftView shift, MoneyMovementView moneyMovement)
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

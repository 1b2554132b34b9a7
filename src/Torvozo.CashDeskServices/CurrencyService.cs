/*
 * Supplies default ICurrencyService behaviour: each method, when TraceHelper.UseMethodCallTracking
 * is set, passes its own MethodInfo to ServicesHelper.TraceMethodNotImplemented and then returns
 * an empty result. Every member is virtual, so a subclass overrides the methods it supplies and
 * keeps this fallback for the rest.
 */
using System.Reflection;
using Torvozo.Helpers;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
	public class CurrencyService : ICurrencyService
	{
		public virtual CurrencyView GetMainCurrency(LoginView login)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());

			return null;
		}

		public virtual CurrencyView GetCurrency(LoginView login, string currencyId)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());

			return null;
		}

		public virtual string Format(decimal amount, CurrencyView currency)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());

			return null;
		}

		public virtual decimal Convert(decimal sourceAmount, CurrencyView sourceCurrency, CurrencyView destinationCurrency)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			
			// Convert returns decimal.MinValue as its empty result because decimal is a value type
			// and cannot be null.
			return decimal.MinValue;
		}
	}
}

/*
 * Keeps one shared instance that implements ICurrencyService by forwarding each call to
 * ServicesHelper.CallMethod. Each call passes the RegisteredServices list, its own reflected
 * MethodBase and its arguments in parameter order, then casts the result to the member's return
 * type.
 */
using System.Collections.Generic;
using System.Reflection;
using Torvozo.Services;
using System;

namespace Torvozo.CashDeskServices
{
	public sealed class CurrencyServiceManager : ICurrencyService
	{
		static CurrencyServiceManager _myInstance;

		/// <summary>
		/// Private constructor, so MyInstance is the only way to obtain an object.
		/// </summary>
		CurrencyServiceManager()
		{
		}

		#region ICurrencyService Members

		public static CurrencyServiceManager MyInstance
		{
			get
			{
				if (_myInstance == null)
					_myInstance = new CurrencyServiceManager();

				return _myInstance;
			}
		}

		/// <summary>
		/// Created empty on first access; services are added through the returned list itself, as
		/// there is no separate register member.
		/// </summary>
		List<ICurrencyService> _registeredServices;
		public List<ICurrencyService> RegisteredServices
		{
			get
			{
				if (_registeredServices == null)
					_registeredServices = new List<ICurrencyService>();

				return _registeredServices;
			}
		}

		public CurrencyView GetMainCurrency(LoginView login)
		{
			// A null result casts to a null CurrencyView without error, so no fallback is needed
			// here.
			return (CurrencyView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), new object[] { login });
		}

		public CurrencyView GetCurrency(LoginView login, string currencyId)
		{
			return (CurrencyView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), new object[] { login, currencyId });
		}

		public string Format(decimal amount, CurrencyView currency)
		{
			return (string)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), new object[] { amount,
																															 currency });
		}

		public decimal Convert(decimal sourceAmount, CurrencyView sourceCurrency, CurrencyView destinationCurrency)
		{
			object result = ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), new object[] { sourceAmount,
																															sourceCurrency,
																															destinationCurrency });
			// Unboxing null to decimal would throw, so a null from CallMethod falls back to the
			// unconverted amount: converting 100 with no result gives 100 back, whatever the two
			// currencies are.
			if (result == null)
				return sourceAmount;
			else
				return (decimal)result;
		}

		#endregion
	}
}

using System.Collections.Generic;
using System.Reflection;
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    /// <summary>
    /// Forwards the currency questions to the registered services; the first answer given is kept.
    /// </summary>
    public sealed class CurrencyServiceManager : ICurrencyService
    {
        private static CurrencyServiceManager _myInstance;

        private CurrencyServiceManager()
        {
        }

        public static CurrencyServiceManager MyInstance
        {
            get
            {
                if (_myInstance == null)
                {
                    _myInstance = new CurrencyServiceManager();
                }
                return _myInstance;
            }
        }

        private List<ICurrencyService> _registeredServices;

        public List<ICurrencyService> RegisteredServices
        {
            get
            {
                if (_registeredServices == null)
                {
                    _registeredServices = new List<ICurrencyService>();
                }
                return _registeredServices;
            }
        }

        public CurrencyView GetMainCurrency() { return (CurrencyView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod()); }
        public CurrencyView GetCurrency(string currencyId) { return (CurrencyView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), currencyId); }
        public string Format(decimal amount, CurrencyView currency) { return (string)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), amount, currency); }

        /// <summary>
        /// The amount stays as it is when no service converts it.
        /// </summary>
        public decimal Convert(decimal sourceAmount, CurrencyView sourceCurrency, CurrencyView destinationCurrency)
        {
            object result = ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), sourceAmount, sourceCurrency, destinationCurrency);
            return (result is decimal) ? (decimal)result : sourceAmount;
        }
    }
}

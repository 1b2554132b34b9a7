/*
 * Contract for currency lookup, formatting an amount in a currency and converting decimal amounts
 * between two currencies.
 */
using Torvozo.Services;
namespace Torvozo.CashDeskServices
{
	public interface ICurrencyService
	{
		CurrencyView GetMainCurrency(LoginView login);
		CurrencyView GetCurrency(LoginView login, string currencyId);
		string Format(decimal amount, CurrencyView currency);
		decimal Convert(decimal sourceAmount, CurrencyView sourceCurrency, CurrencyView destinationCurrency);

	}
}

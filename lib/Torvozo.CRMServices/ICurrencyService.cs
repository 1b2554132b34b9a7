namespace Torvozo.CRMServices
{
    /// <summary>
    /// The currencies in which order amounts are shown and paid.
    /// </summary>
    public interface ICurrencyService
    {
        CurrencyView GetMainCurrency();
        CurrencyView GetCurrency(string currencyId);
        string Format(decimal amount, CurrencyView currency);
        decimal Convert(decimal sourceAmount, CurrencyView sourceCurrency, CurrencyView destinationCurrency);
    }
}

/*
 * Money denomination kinds, with None at zero and Token last at four.
 */
namespace Torvozo.CashDeskServices
{
	/// <summary>
	/// DenominationTypeEnum.
	/// </summary>
	public enum DenominationTypeEnum
	{
		None,
		Coin,
		Banknote,
		Any,
		Token
	}
}

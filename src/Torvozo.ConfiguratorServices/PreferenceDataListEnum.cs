/*
 * Picks the item list that IPreferenceService.GetListItem returns; Owner is 0 and B2BCustomer 8.
 */
namespace Torvozo.ConfiguratorServices
{
	public enum PreferenceDataListEnum : int
	{
		Owner, PriceCategory, Product, Payment,
		FavoriteActionPad, PaymentsActionPad, CashDeskActionPad, ShiftHistoryActionPad,
		B2BCustomer,
	}
}

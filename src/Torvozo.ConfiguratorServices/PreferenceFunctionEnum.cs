/*
 * Functions whose right GetPreferenceRight checks: three create rights (0 to 2), then three read
 * rights (3 to 5).
 */
namespace Torvozo.ConfiguratorServices
{
	public enum PreferenceFunctionEnum : int
	{
		CreateCashDeskPreference, CreateSaleProfilePreference, CreateUserPreference,
		ReadPreferenceCashDesk, ReadPreferenceSaleProfile, ReadPreferenceUser,
	}
}

/*
 * Holds the values of PreferenceView.StartDate: go back to today, or keep the selected date.
 */
namespace Torvozo.ConfiguratorServices
{
	public enum BeginningOfTransactionActionEnum
	{
		BackToToday,
		KeepSelectedDate
	}
}

/*
 * Day change options; Default is 0, so an uninitialized field holds Default.
 */
namespace Torvozo.ConfiguratorServices
{
	public enum DayChangePreferenceEnum : int
	{
		Default, TomorrowFrom, YesterdayUntil,
	}
}

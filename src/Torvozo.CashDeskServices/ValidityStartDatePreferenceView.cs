/*
 * Serializable validity start date preference holding Deposit, AutomaticToday and TomorrowHour;
 * its constructors, unlike the other views here, assign no Id or representation.
 */
using System;
using Torvozo.Services;
namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class ValidityStartDatePreferenceView : BaseView
	{
		/// <summary>
		/// Defaults both flags to true and TomorrowHour to the full current date and time, not a
		/// bare hour.
		/// </summary>
		public ValidityStartDatePreferenceView(): this(true, true, DateTime.Now)
		{
		}

		public ValidityStartDatePreferenceView(bool deposit, bool automaticToday, DateTime tomorrowHour)
		{
			Deposit = deposit;
			AutomaticToday = automaticToday;
			TomorrowHour = tomorrowHour;
		}

		public bool Deposit { get; set; }
		public bool AutomaticToday { get; set; }
		public DateTime TomorrowHour { get; set; }
	}
}

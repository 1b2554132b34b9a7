/*
 * Serializable preference settings: how often online status is checked and a deadline before
 * production, both in minutes, plus whether pricing is dynamic.
 */
using System;

using Torvozo.Helpers;
using Torvozo.Services;


namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class PreferencesView : BaseView
	{
		#region Constructors
		public PreferencesView() : this(Guid.NewGuid().ToString(), String.Empty)
		{
		}

		public PreferencesView(String id, String stringRepresentation)
		{
			Id = id;
			StringRepresentation = stringRepresentation;

			// Defaults: a one-minute status check, a zero-minute deadline and no dynamic pricing.
			CheckOnLineStatusInMinutes = 1;
			DeadlineBeforeProductionInMinutes = 0;
			IsDynamicPricing = false;
		}
		#endregion

		#region Properties
		public int CheckOnLineStatusInMinutes { get; set; }
		public int DeadlineBeforeProductionInMinutes { get; set; }
		public bool IsDynamicPricing { get; set; }
		#endregion
	}
}

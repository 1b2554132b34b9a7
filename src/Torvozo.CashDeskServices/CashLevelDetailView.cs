/*
 * Counts how many units of one denomination, identified by its code, are held in a cash level; the
 * unsigned Count cannot go negative.
 */
using System;
using Torvozo.Services;


namespace Torvozo.CashDeskServices
{
	public class CashLevelDetailView
	{
		#region Constructors
		public CashLevelDetailView(String denominationCode, ulong count)
		{
			DenominationCode = denominationCode;
			Count = count;
		}
		#endregion



		#region Properties
		public String DenominationCode { get; set; }
		public ulong Count { get; set; }
		#endregion
	}
}

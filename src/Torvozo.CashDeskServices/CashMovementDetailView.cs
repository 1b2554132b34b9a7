/*
 * Counts how many units of one denomination, identified by its code, take part in a cash movement;
 * the unsigned Count cannot go negative.
 */
using System;
using Torvozo.Services;


namespace Torvozo.CashDeskServices
{
	public class CashMovementDetailView
	{
		#region Constructors
		public CashMovementDetailView(String denominationCode, ulong count)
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

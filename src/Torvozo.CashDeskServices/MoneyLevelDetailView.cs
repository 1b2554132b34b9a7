/*
 * Serializable breakdown of a money level for one payment type: an amount, a foreign-currency
 * amount, a document count and optional per-denomination cash counts. The two-argument constructor
 * leaves CashLevelDetails null, and no constructor sets AmountForeignCurrency or DocumentCount.
 */
using System;
using Torvozo.Services;


namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class MoneyLevelDetailView
	{
		#region Constructors
		public MoneyLevelDetailView(String paymentTypeId, decimal amount) : this(paymentTypeId, amount, (CashLevelDetailView[])null)
		{
		}
		public MoneyLevelDetailView(String paymentTypeId, decimal amount, CashLevelDetailView[] cashLevelDetails)
		{
			PaymentTypeId = paymentTypeId;
			Amount = amount;
			CashLevelDetails = cashLevelDetails;
		}
		#endregion



		#region Properties
		public String PaymentTypeId { get; set; }
		public decimal Amount { get; set; }
		public decimal AmountForeignCurrency { get; set; }
		public CashLevelDetailView[] CashLevelDetails { get; set; }
		public ulong DocumentCount { get; set; }
		#endregion

	}
	
}

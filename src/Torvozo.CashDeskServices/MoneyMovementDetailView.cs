/*
 * Serializable part of a money movement for one payment type: amount, foreign-currency amount,
 * document count and optional per-denomination counts. The two-argument constructor leaves
 * CashMovementDetails null; AmountForeignCurrency and DocumentCount are set only through their
 * properties.
 */
using System;
using Torvozo.Services;


namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class MoneyMovementDetailView
	{
		#region Constructors
		public MoneyMovementDetailView(String paymentTypeId, decimal amount) : this(paymentTypeId, amount, (CashMovementDetailView[])null)
		{
		}
		public MoneyMovementDetailView(String paymentTypeId, decimal amount, CashMovementDetailView[] cashMovementDetails)
		{
			PaymentTypeId = paymentTypeId;
			Amount = amount;
			CashMovementDetails = cashMovementDetails;
		}
		#endregion



		#region Properties
		public String PaymentTypeId { get; set; }
		public decimal Amount { get; set; }
		public decimal AmountForeignCurrency { get; set; }
		public CashMovementDetailView[] CashMovementDetails { get; set; }
		public ulong DocumentCount { get; set; }
		#endregion

	}
	
}

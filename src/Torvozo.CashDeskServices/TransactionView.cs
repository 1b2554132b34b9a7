/*
 * Serializable transaction summary: number, date, customer, amounts, data carrier, sale profile,
 * cash desk, user and order. Constructors chain from the parameterless one, which picks a fresh
 * GUID Id, to the eleven-argument one that assigns every property except OrderId, which stays null
 * unless set.
 */
using System;
using Torvozo.Services;
namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class TransactionView : BaseView
	{
		public TransactionView(): this(Guid.NewGuid().ToString(), string.Empty)
		{
		}

		/// <summary>
		/// Defaults: empty strings for number, customer, sale profile, cash desk and user,
		/// DateTime.Now as date, zero for both amounts, and null, not empty, for DataCarrierId.
		/// </summary>
		public TransactionView(string id, string stringRepresentation) : this(id, stringRepresentation, string.Empty, DateTime.Now, string.Empty, decimal.Zero, decimal.Zero, null, string.Empty, string.Empty, string.Empty)
		{
		}

		public TransactionView(string id, string stringRepresentation, string transactionNumber, DateTime transactionDate, string b2BCustomerId, decimal amount, decimal remainingAmount, string dataCarrierId, string saleProfileId, string cashDeskId, string userId)
		{
			Id = id;
			StringRepresentation = stringRepresentation;
			TransactionNumber = transactionNumber;
			TransactionDate = transactionDate;
			B2BCustomerId = b2BCustomerId;
			Amount = amount;
			RemainingAmount = remainingAmount;
			DataCarrierId = dataCarrierId;
			SaleProfileId = saleProfileId;
			CashDeskId = cashDeskId;
			UserId = userId;
		}

		public string TransactionNumber { get; set; }
		public DateTime TransactionDate { get; set; }
		public string B2BCustomerId { get; set; }
		public string OrderId { get; set; }
		public decimal Amount { get; set; }
		public decimal RemainingAmount { get; set; }
		public string DataCarrierId { get; set; }
		public string SaleProfileId { get; set; }
		public string CashDeskId { get; set; }
		public string UserId { get; set; }
	}
}

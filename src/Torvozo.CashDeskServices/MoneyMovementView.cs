/*
 * Serializable money movement at a point of sale, with its date, amount, movement type and
 * per-payment-type details. There is no parameterless constructor, so point of sale, date, amount
 * and type are always given.
 */
using System;
using Torvozo.Helpers;
using Torvozo.Services;


namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class MoneyMovementView : BaseView
	{
		#region Constructors
		/// <summary>
		/// Generates a new GUID id, an empty string representation and a null user id.
		/// </summary>
		public MoneyMovementView(String pointOfSaleId, DateTime transactionDate, decimal amount, MoneyMovementTypeEnum type)
			: this(Guid.NewGuid().ToString(), String.Empty, pointOfSaleId, (String)null, transactionDate, amount, type)
		{
		}
		public MoneyMovementView(String id, String stringRepresentation, String pointOfSaleId, String userId, 
			DateTime transactionDate, decimal amount, MoneyMovementTypeEnum type)
		{
			Id = id;
			StringRepresentation = stringRepresentation;
			PointOfSaleId = pointOfSaleId;
			UserId = userId;
			TransactionDate = transactionDate;
			Amount = amount;
		  Type = type;
		}
		#endregion



		#region Properties
		public String PointOfSaleId { get; set; }
		public String UserId { get; set; }
		public DateTime TransactionDate { get; set; }
    public MoneyMovementTypeEnum Type { get; set; }
		/// <summary>
		/// Details, SortOrder and Comment are never set by a constructor and start null.
		/// </summary>
		public MoneyMovementDetailView[] MoneyMovementDetails { get; set; }
		public String SortOrder { get; set; }
		public decimal Amount { get; set; }
    public String Comment { get; set; }
		#endregion

	}
	
}

/*
 * Serializable money level recorded for a point of sale at a given date. It may be tied to a shift
 * and a user, and holds a total amount plus per-payment-type details, which no constructor sets.
 */
using System;
using Torvozo.Helpers;
using Torvozo.Services;


namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class MoneyLevelView : BaseView
	{
		#region Constructors
    /// <summary>
    /// Unlike the other views, this leaves Id and StringRepresentation null instead of making a
    /// GUID; the point of sale becomes an empty string and the date DateTime.MinValue.
    /// </summary>
    public MoneyLevelView()
      : this((string) null, (string) null)
		{
		}
		public MoneyLevelView(String id, String stringRepresentation)
      : this(id, stringRepresentation, string.Empty, null, null, DateTime.MinValue, 0m)
		{
		}
		/// <summary>
		/// Creates a new level with a fresh GUID id, leaving shift and user null.
		/// </summary>
		public MoneyLevelView(String pointOfSaleId, DateTime date, decimal amount)
			: this(Guid.NewGuid().ToString(), String.Empty, pointOfSaleId, (String)null, (String)null, date, amount)
		{
		}
		public MoneyLevelView(String id, String stringRepresentation, String pointOfSaleId, String shiftId, String userId, DateTime date, decimal amount)
		{
			Id = id;
			StringRepresentation = stringRepresentation;
			PointOfSaleId = pointOfSaleId;
			ShiftId = shiftId;
			UserId = userId;
			Date = date;
			Amount = amount;
		}
		#endregion



		#region Properties
		public String PointOfSaleId { get; set; }
		public String ShiftId { get; set; }
		public String UserId { get; set; }
		public DateTime Date { get; set; }
		public MoneyLevelDetailView[] MoneyLevelDetails { get; set; }
		public decimal Amount { get; set; }
		#endregion
	}
}

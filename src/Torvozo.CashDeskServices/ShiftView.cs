/*
 * Serializable view of one shift: its id and text, its open and accounting dates, and two
 * adjustment flags, passed as an argument and result of the shift services.
 */
using System;

using Torvozo.Services;

using CrystalDecisions.CrystalReports.Engine;

namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class ShiftView : BaseView
	{
		/// <summary>
		/// A new view gets a fresh GUID id, empty text, today's date at midnight for both dates,
		/// and both flags false.
		/// </summary>
		public ShiftView() : this(Guid.NewGuid().ToString(), String.Empty, DateTime.Today, DateTime.Today, false, false)
		{ }

		public ShiftView(String id, String stringRepresentation, DateTime openDate, DateTime accountingDate, Boolean isAdjustable, Boolean isAdjusted)
		{
			Id = id;
			base.StringRepresentation = stringRepresentation;
			OpenDate = openDate;
			AccountingDate = accountingDate;
			IsAdjustable = isAdjustable;
			IsAdjusted = isAdjusted;
		}

		public DateTime OpenDate { get; set; }

		public DateTime AccountingDate { get; set; }

		public Boolean IsAdjustable { get; set; }

		public Boolean IsAdjusted { get; set; }
	}
}

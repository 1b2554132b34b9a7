using System;

using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
	/// <summary>
	/// Container for peroduct operations issuing status.
	/// </summary>
	[Serializable]
	public class ProductOperationIssuingStatusView : BaseView
	{
		//proeprties
		/// <summary>
		/// Product Operation identity
		/// </summary>
		public string ProductOperationId { get; set; }

		/// <summary>
		/// Issuing status
		/// </summary>
		public IssuingStatusEnum Status { get; set; }

		/// <summary>
		/// Paper/token ticket quantity currently issued.
		/// </summary>
		public int IssuingQuantity { get; set; }

		/// <summary>
		/// Duplicate paper ticket quantity currently issued.
		/// </summary>
		public int IssuingDuplicateTicketQuantity { get; set; }
	}
}

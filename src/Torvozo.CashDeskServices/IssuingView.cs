/*
 * Serializable data object for one issuing run, carrying its status, message details, quantities,
 * product operation id and pause state between the issuing methods.
 */
using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
	[Serializable()]
	public class IssuingView : BaseView
	{
        #region Constructors

		/// <summary>
		/// Gives each new view a fresh GUID string as Id and an empty StringRepresentation.
		/// </summary>
		public IssuingView() : this(Guid.NewGuid().ToString(), string.Empty)
		{
		}
		
		/// <summary>
		/// Assigns the two given values directly, with no check for null.
		/// </summary>
		public IssuingView(string id, string stringRepresentation)
		{
            this.Id = id;
            this.StringRepresentation = stringRepresentation;
        }
        #endregion

		#region Properties

		public IssuingStatusEnum Status { get; set; }
		
		public string MessageId { get; set; }
		
		public string MessageName { get; set; }
		
		public string MessageSource { get; set; }
		
		public IssuingStatusManagementModeEnum MessageManagementMode { get; set; }

		public int IssuingQuantity { get; set; }
		
		public int IssuingDuplicateTicketQuantity { get; set; }
		
		public string ProductOperationId { get; set; }
		
		public bool IsPausedIssuing { get; set; }
		
		public string WarningMessage { get; set; }
		
		public string InformationMessage { get; set; }
		
		#endregion
	}
}

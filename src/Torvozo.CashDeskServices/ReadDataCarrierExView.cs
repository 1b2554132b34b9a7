/*
 * Result of reading a data carrier: either the carrier that was read, or an error message with a
 * no-ticket flag. Success is derived from whether a carrier is present, and ToValidationView turns
 * the outcome into a ValidationView.
 */
using System;
using Torvozo.Services;


namespace Torvozo.CashDeskServices
{
	public class ReadDataCarrierExView
	{
		#region Constructors
		private ReadDataCarrierExView()
		{
		}
		public ReadDataCarrierExView(DataCarrierView dataCarrier)
		{
			DataCarrier = dataCarrier;
		}
		/// <summary>
		/// Goes through the private constructor, so DataCarrier stays null and Success is false.
		/// </summary>
		public static ReadDataCarrierExView MakeUnsuccessfulReadWithErrorMessage(String errorMessage, bool noTicket)
		{
			ReadDataCarrierExView result = new ReadDataCarrierExView();
			result.ErrorMessage = errorMessage;
			result.NoTicket = noTicket;
			return result;
		}
		#endregion



		#region Properties
		public DataCarrierView DataCarrier { get; private set; }
		#endregion



		#region Methods
		public ValidationView ToValidationView()
		{
			return new ValidationView(Success, ErrorMessage);
		}
		#endregion



		#region Properties
		public bool Success
		{
			get
			{
				return DataCarrier != null;
			}
		}
		public bool NoTicket { get; private set; }
		public String ErrorMessage { get; private set; }
		#endregion
	}
}

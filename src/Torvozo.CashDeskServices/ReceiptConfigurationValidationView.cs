/*
 * Serializable result of validating a receipt configuration, holding an enumerated value and a
 * message. With no arguments it is AllIsOK with an empty message; given only a value, the message
 * is empty.
 */
using System;
using Torvozo.Services;


namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class ReceiptConfigurationValidationView : BaseView
	{
		#region Constructors
		public ReceiptConfigurationValidationView() : this(ReceiptConfigurationValidationValueEnum.AllIsOK)
		{
		}
		public ReceiptConfigurationValidationView(ReceiptConfigurationValidationValueEnum value)
			: this(value, String.Empty)
		{
		}
		public ReceiptConfigurationValidationView(ReceiptConfigurationValidationValueEnum value, String message)
		{
			Value = value;
			Message = message;
		}
		#endregion



		#region Properties
		public ReceiptConfigurationValidationValueEnum Value { get; set; }
		public String Message { get; set; }
		#endregion
	}
}

/*
 * Serializable result of validating preferences: an enumerated value and a message. Constructors
 * chain down to the two-argument one, defaulting to AllIsOK and an empty message.
 */
using System;
using Torvozo.Services;


namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class PreferencesValidationView : BaseView
	{
		#region Constructors
		public PreferencesValidationView() : this(PreferencesValidationValueEnum.AllIsOK)
		{
		}
		public PreferencesValidationView(PreferencesValidationValueEnum value)
			: this(value, String.Empty)
		{
		}
		public PreferencesValidationView(PreferencesValidationValueEnum value, String message)
		{
			Value = value;
			Message = message;
		}
		#endregion



		#region Properties
		public PreferencesValidationValueEnum Value { get; set; }
		public String Message { get; set; }
		#endregion
	}
}

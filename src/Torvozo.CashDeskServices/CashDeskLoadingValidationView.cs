/*
 * Holds the outcome of three checks made when a cash desk loads: online configuration, login and
 * issuing configuration. It adds a message and optional detail fields, and AllIsOK folds the three
 * check results into one flag.
 */
using System;
using Torvozo.Services;


namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class CashDeskLoadingValidationView : BaseView
	{
		#region Constructors
		/// <summary>
		/// Starts with all three checks passed and an empty message, so AllIsOK is true until one
		/// of the three results is changed.
		/// </summary>
		public CashDeskLoadingValidationView() : this(OnLineConfigurationValidationValueEnum.AllIsOK, LoginValidationValueEnum.AllIsOK, IssuingConfigurationValidationValueEnum.AllIsOK)
		{
		}
		public CashDeskLoadingValidationView(OnLineConfigurationValidationValueEnum onLineConfigurationValidation, LoginValidationValueEnum loginValidation, IssuingConfigurationValidationValueEnum issuingConfigurationValidation)
			: this(onLineConfigurationValidation, loginValidation, issuingConfigurationValidation, String.Empty)
		{
		}
		public CashDeskLoadingValidationView(OnLineConfigurationValidationValueEnum onLineConfigurationValidation, LoginValidationValueEnum loginValidation, IssuingConfigurationValidationValueEnum issuingConfigurationValidation, String message)
		{
			OnLineConfigurationValidation = onLineConfigurationValidation;
			LoginValidation = loginValidation;
			IssuingConfigurationValidation = issuingConfigurationValidation;
			Message = message;
		}
		#endregion



		#region Properties
		/// <summary>
		/// True only when all three results equal their AllIsOK value. For example, a failed login
		/// alone makes it false even if both configurations pass. Message, DetailType and Details
		/// are not consulted.
		/// </summary>
		public bool AllIsOK
		{
			get
			{
				return OnLineConfigurationValidation == OnLineConfigurationValidationValueEnum.AllIsOK
					&& LoginValidation == LoginValidationValueEnum.AllIsOK
					&& IssuingConfigurationValidation == IssuingConfigurationValidationValueEnum.AllIsOK;
			}
		}
		public OnLineConfigurationValidationValueEnum OnLineConfigurationValidation { get; set; }
		public LoginValidationValueEnum LoginValidation { get; set; }
		public IssuingConfigurationValidationValueEnum IssuingConfigurationValidation { get; set; }
		public String Message { get; set; }
		/// <summary>
		/// Neither DetailType nor Details is set by any constructor, so both keep their default
		/// values until assigned.
		/// </summary>
		public ValidationViewDetailType DetailType { get; set; }
		public String Details { get; set; }
		#endregion
	}
}
